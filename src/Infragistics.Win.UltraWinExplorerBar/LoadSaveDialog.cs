/*
 * Shows a form where the user picks a layout file and a format (XML or binary), then loads the
 * explorer bar's layout from that file or saves the layout to it, depending on the dialog type
 * given to the constructor. The Load event restores the form's position, size and last-used
 * folders from a per-user registry key, and the Closed event writes them back, so these two
 * handlers bracket every session. The filename box is disabled, so Browse fills it, and that in
 * turn enables OK. OK runs LoadLayout or SaveLayout and then closes the form; file and stream
 * errors in those two methods appear in message boxes and become a false return.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Security;
using System.Security.Permissions;
using Microsoft.Win32;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinExplorerBar
{
	/// <summary>
	/// A fixed-size dialog with no control box; closing goes through OK or Cancel.
	/// </summary>
	internal class LoadSaveDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.TextBox txtFilename;
		private System.Windows.Forms.Button cmdBrowse;
		private System.Windows.Forms.RadioButton opBinary;
		private System.Windows.Forms.GroupBox grpSelectFormat;
		private System.Windows.Forms.Label lblLayoutFilename;
		private System.Windows.Forms.RadioButton opXML;

        /// <summary>
        /// Registry information
        /// </summary>
        internal static readonly string   REG_KEY = UltraExplorerBar.REG_KEY + @"\LoadSaveLayoutDialog";

		/// <summary>
		/// Required designer variable.
		/// </summary>
        private System.ComponentModel.Container components = null;

		#region Private Variables

		/// <summary>
		/// Selects the Load or Save branch in InitializeDialogStrings, cmdBrowse_Click and
		/// cmdOK_Click; the switches in the two click handlers handle only these two values.
		/// </summary>
		private LoadSaveDialogType	dialogType	= LoadSaveDialogType.Save;
		private UltraExplorerBar	explorerBar	= null;
        /// <summary>
        /// Seed InitialDirectory of the file dialogs; replaced from the registry on Load, falling
        /// back to the current directory when no value is stored.
        /// </summary>
        private string      loadLayoutLastFolder = String.Empty;
        private string      saveLayoutLastFolder = String.Empty;
		#endregion Private Variables
		
		#region Constructor/Destructor

		internal LoadSaveDialog(UltraExplorerBar explorerBar, LoadSaveDialogType dialogType)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.explorerBar = explorerBar;
			this.dialogType = dialogType;

			// Must follow InitializeComponent, because it writes to the controls that
			// InitializeComponent creates.
			InitializeDialogStrings();
		}

		/// <summary>
		/// Clean up any resources being used.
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
		#endregion Constructor/Destructor

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.cmdOK = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.grpSelectFormat = new System.Windows.Forms.GroupBox();
			this.opXML = new System.Windows.Forms.RadioButton();
			this.opBinary = new System.Windows.Forms.RadioButton();
			this.txtFilename = new System.Windows.Forms.TextBox();
			this.lblLayoutFilename = new System.Windows.Forms.Label();
			this.cmdBrowse = new System.Windows.Forms.Button();
			this.grpSelectFormat.SuspendLayout();
			this.SuspendLayout();
			// 
			// cmdOK
			// 
			this.cmdOK.Enabled = false;
			this.cmdOK.Location = new System.Drawing.Point(296, 16);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(80, 24);
			this.cmdOK.TabIndex = 0;
			this.cmdOK.Text = "OK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(296, 48);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(80, 24);
			this.cmdCancel.TabIndex = 0;
			this.cmdCancel.Text = "Cancel";
			this.cmdCancel.Click += new System.EventHandler(this.cmdCancel_Click);
			// 
			// grpSelectFormat
			// 
			this.grpSelectFormat.Controls.AddRange(new System.Windows.Forms.Control[] {
																						  this.opXML,
																						  this.opBinary});
			this.grpSelectFormat.Location = new System.Drawing.Point(16, 72);
			this.grpSelectFormat.Name = "grpSelectFormat";
			this.grpSelectFormat.Size = new System.Drawing.Size(232, 88);
			this.grpSelectFormat.TabIndex = 1;
			this.grpSelectFormat.TabStop = false;
			this.grpSelectFormat.Text = "Select Format";
			// 
			// opXML
			// 
			this.opXML.Checked = true;
			this.opXML.Location = new System.Drawing.Point(24, 24);
			this.opXML.Name = "opXML";
			this.opXML.Size = new System.Drawing.Size(176, 24);
			this.opXML.TabIndex = 0;
			this.opXML.TabStop = true;
			this.opXML.Text = "XML";
			// 
			// opBinary
			// 
			this.opBinary.Location = new System.Drawing.Point(24, 56);
			this.opBinary.Name = "opBinary";
			this.opBinary.Size = new System.Drawing.Size(176, 24);
			this.opBinary.TabIndex = 0;
			this.opBinary.Text = "Binary";
			// 
			// txtFilename
			// 
			this.txtFilename.Enabled = false;
			this.txtFilename.Location = new System.Drawing.Point(16, 32);
			this.txtFilename.Name = "txtFilename";
			this.txtFilename.Size = new System.Drawing.Size(232, 21);
			this.txtFilename.TabIndex = 2;
			this.txtFilename.Text = "";
			this.txtFilename.TextChanged += new System.EventHandler(this.txtFilename_TextChanged);
			// 
			// lblLayoutFilename
			// 
			this.lblLayoutFilename.Location = new System.Drawing.Point(16, 16);
			this.lblLayoutFilename.Name = "lblLayoutFilename";
			this.lblLayoutFilename.Size = new System.Drawing.Size(232, 16);
			this.lblLayoutFilename.TabIndex = 3;
			this.lblLayoutFilename.Text = "Layout Filename";
			// 
			// cmdBrowse
			// 
			this.cmdBrowse.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.cmdBrowse.Location = new System.Drawing.Point(249, 32);
			this.cmdBrowse.Name = "cmdBrowse";
			this.cmdBrowse.Size = new System.Drawing.Size(22, 20);
			this.cmdBrowse.TabIndex = 4;
			this.cmdBrowse.Text = "...";
			this.cmdBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
			this.cmdBrowse.Click += new System.EventHandler(this.cmdBrowse_Click);
			// 
			// LoadSaveDialog
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 14);
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(394, 176);
			this.ControlBox = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.cmdBrowse,
																		  this.lblLayoutFilename,
																		  this.txtFilename,
																		  this.grpSelectFormat,
																		  this.cmdOK,
																		  this.cmdCancel});
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "LoadSaveDialog";
			this.Text = "LoadSaveDialog";
			this.Load += new System.EventHandler(this.LoadSaveDialog_Load);
			this.Closed += new System.EventHandler(this.LoadSaveDialog_Closed);
			this.grpSelectFormat.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		#region Private Methods
		private void ApplySettingsFromRegistry()
		{
            // apply last used settings
            //
            try
            {
                // The assert covers the whole method body, so the registry calls below pass
                // code-access checks for HKEY_CURRENT_USER.
                RegistryPermission perm = new RegistryPermission( RegistryPermissionAccess.AllAccess, Registry.CurrentUser.Name );
                perm.Assert();

                // CreateSubKey opens the key, or creates it if absent, so SaveSettingsToRegistry,
                // which only opens it, finds it when the form closes.
                RegistryKey regKey = Registry.CurrentUser.CreateSubKey( REG_KEY );

                if ( null != regKey )
                {
                    // Each value defaults to the current location or size, so on a first run the
                    // form keeps its designer placement; stored values come back through
                    // Convert.ToInt32.
                    this.Location = new Point(
                        Convert.ToInt32( regKey.GetValue("DialogX", this.Location.X) ),
                        Convert.ToInt32( regKey.GetValue("DialogY", this.Location.Y) ) );

                    this.Size = new Size(
                        Convert.ToInt32( regKey.GetValue("DialogWidth", this.Size.Width) ),
                        Convert.ToInt32( regKey.GetValue("DialogHeight", this.Size.Height) ) );

                    this.loadLayoutLastFolder = (string)regKey.GetValue( "LoadLayoutFolder", Environment.CurrentDirectory );
                    this.saveLayoutLastFolder = (string)regKey.GetValue( "SaveLayoutFolder", Environment.CurrentDirectory );
                }

            }
            catch ( SecurityException )
            {
                // not enough permissions to read the registry, but
                // we can still continue
                //
            }
		}

		private void InitializeDialogStrings()
		{
			// Set dialog titles based on dialog type
			if (this.dialogType == LoadSaveDialogType.Load)
			{
				this.Text = SR.GetString("LoadSaveDialog_LoadTitle");
				this.cmdOK.Text = SR.GetString("LoadSaveDialog_cmd_Load");
			}
			else
			{
				this.Text = SR.GetString("LoadSaveDialog_SaveTitle");
				this.cmdOK.Text = SR.GetString("LoadSaveDialog_cmd_Save");
			}		

			lblLayoutFilename.Text		= SR.GetString("LoadSaveDialog_lbl_LayoutFilename");
			grpSelectFormat.Text		= SR.GetString("LoadSaveDialog_grp_SelectFormat");
			opBinary.Text				= SR.GetString("LoadSaveDialog_op_Binary");
			opXML.Text					= SR.GetString("LoadSaveDialog_op_XML");
			cmdCancel.Text				= SR.GetString("LoadSaveDialog_cmd_Cancel");
		}

		/// <summary>
		/// Returns true only when the name is non-empty, the file exists, the stream opens and the
		/// explorer bar loads without an exception. An empty name returns false with no message;
		/// every other failure shows a message box first.
		/// </summary>
		private bool LoadLayout()
		{
			// First, verify that something has been entered for the
			// filename
			if ( txtFilename.Text.Length == 0 )
				return false;

			// Verify the specified file exists
			if ( !System.IO.File.Exists(this.txtFilename.Text) )
			{
				string message = SR.GetString("LayoutFileNotFound", this.txtFilename.Text );
				MessageBox.Show(this, message, 
					SR.GetString("LayoutFileNotFoundTitle"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			// Load the layout from that file
			System.IO.FileStream stream = null;

			// Create a stream for the file
			try
			{
				stream = new System.IO.FileStream(this.txtFilename.Text, System.IO.FileMode.Open);
			}
			catch( Exception e )
			{
				if ( this == null )
					throw e;

				string message = SR.GetString("ErrorCreatingStream", e.Message );
				MessageBox.Show(this, message, 
					SR.GetString("ErrorCreatingStreamTitle"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			// If we successfully created the stream, then attempt to
			// load the layout from it
			if ( stream != null )
			{
				// Holds the exception text so the stream is closed before any message box appears;
				// non-empty means the load failed.
				string message = string.Empty;

				// Attempt to load the layout from the stream
				try
				{
					// Be sure we are at the beginning of the file
					stream.Seek(0, System.IO.SeekOrigin.Begin);

					// Load the layout based on the selected format
					if ( this.opBinary.Checked )
						this.explorerBar.LoadFromBinary( stream );
					else
						this.explorerBar.LoadFromXml( stream );
				}
				catch (Exception e )
				{
					if ( this == null )
						throw e;

					message = e.Message;
				}

				// Close the stream
				stream.Close();

				// If we have an error message, throw up the message box
				// notifying the user of the problem.
				if ( message.Length != 0 )
				{
					string messageStr = SR.GetString("ErrorLoadingStream", message );
					MessageBox.Show(this, messageStr, 
						SR.GetString("ErrorLoadingStreamTitle"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return false;
				}

				return true;				
			}

			return false;
		}

		/// <summary>
		/// Mirrors LoadLayout but skips the existence check, because FileMode.Create makes a new
		/// file or truncates an existing one before the layout is written.
		/// </summary>
		private bool SaveLayout()
		{
			// First, verify that something has been entered for the
			// filename
			if ( this.txtFilename.Text.Length == 0 )
				return false;

			// Attempt to save the layout to that file
			System.IO.FileStream stream = null;

			// Create a stream for the file
			try
			{
				stream = new System.IO.FileStream(this.txtFilename.Text, System.IO.FileMode.Create);
			}
			catch( Exception e )
			{
				if ( this == null )
					throw e;

				string message = SR.GetString("ErrorCreatingStream", e.Message );
				MessageBox.Show(this, message, 
					SR.GetString("ErrorCreatingStreamTitle"), MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

			// If we successfully created the stream, then attempt to
			// save the layout to it
			if ( stream != null )
			{
				// Collects the exception text so the stream is closed before any message box
				// appears; non-empty means the save failed.
				string message = string.Empty;

				// Attempt to save the layout to the stream
				try
				{
					// Be sure we are at the beginning of the file
					stream.Seek(0, System.IO.SeekOrigin.Begin);

					// Save the layout based on the selected format
					if ( this.opBinary.Checked )
						this.explorerBar.SaveAsBinary( stream );
					else
						this.explorerBar.SaveAsXml( stream );
				}
				catch (Exception e )
				{
					if ( this == null )
						throw e;

					message = e.Message;
				}

				// Close the stream
				stream.Close();

				// If we have an error message, throw up the message box
				// notifying the user of the problem.
				if ( message.Length != 0 )
				{
					string messageStr = SR.GetString("ErrorSavingStream", message );
					MessageBox.Show(this, messageStr, 
						SR.GetString("ErrorSavingStreamTitle"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					return false;
				}

				return true;				
			}	

			return false;
		}

		/// <summary>
		/// Writes the form's position, size and both last-used folders to the key that
		/// ApplySettingsFromRegistry opened or created. OpenSubKey with write access returns null
		/// when the key is absent, and then nothing is written. Only SecurityException is caught.
		/// </summary>
		private void SaveSettingsToRegistry()
		{
			// save last used settings
			//
			try
			{
                RegistryPermission perm = new RegistryPermission( RegistryPermissionAccess.AllAccess, Registry.CurrentUser.Name );
                perm.Assert();

				RegistryKey regKey = Registry.CurrentUser.OpenSubKey( REG_KEY, true );

				if ( null != regKey )
				{
					regKey.SetValue( "DialogX", this.Location.X );
					regKey.SetValue( "DialogY", this.Location.Y );

					regKey.SetValue( "DialogWidth", this.Size.Width );
					regKey.SetValue( "DialogHeight", this.Size.Height );

					regKey.SetValue( "LoadLayoutFolder", this.loadLayoutLastFolder );
					regKey.SetValue( "SaveLayoutFolder", this.saveLayoutLastFolder );
				}
			}
			catch ( SecurityException )
			{
				// not enough permissions to write the registry, but
				// we can still continue
				//
			}
		}

		private void txtFilename_TextChanged(object sender, System.EventArgs e)
		{
			// OK stays disabled while the name is empty, so LoadLayout and SaveLayout normally
			// receive a non-empty name.
			cmdOK.Enabled = txtFilename.Text.Length > 0;
		}

		private void cmdBrowse_Click(object sender, System.EventArgs e)
		{
			switch (this.dialogType)
			{
				case LoadSaveDialogType.Load:
				{
					FileDialog oFileDialog  = new OpenFileDialog();

					oFileDialog.Title           = SR.GetString("LoadSaveDialog_LoadTitle");
					oFileDialog.CheckFileExists = true;
					oFileDialog.ShowHelp        = false;
					oFileDialog.InitialDirectory = this.loadLayoutLastFolder;
					// Extension and filter follow the format button that is checked when Browse is
					// clicked, so the format should be chosen before browsing.
					oFileDialog.DefaultExt  = this.opBinary.Checked ? "bin" : "xml";
					oFileDialog.Filter      = this.opBinary.Checked ? 
										SR.GetString("LoadSaveDialog_FileDialogFilter_Binary") : 
										SR.GetString("LoadSaveDialog_FileDialogFilter_Xml");
					oFileDialog.ShowDialog( this );

					// The dialog result is not examined; any non-empty FileName is copied into the
					// text box, and the last-used folder becomes the process's current directory
					// at that moment.
					if ( oFileDialog.FileName.Length > 0 )
					{
						this.txtFilename.Text = oFileDialog.FileName;
						this.loadLayoutLastFolder = Environment.CurrentDirectory;
					}
						
					break;
				}

				case LoadSaveDialogType.Save:
				{
					FileDialog oFileDialog  = new SaveFileDialog();

					oFileDialog.Title       = SR.GetString("LoadSaveDialog_SaveTitle");
					oFileDialog.ShowHelp    = false;
					oFileDialog.InitialDirectory = this.saveLayoutLastFolder;
					oFileDialog.DefaultExt  = this.opBinary.Checked ? "bin" : "xml";
					oFileDialog.Filter      = this.opBinary.Checked ? 
										SR.GetString("LoadSaveDialog_FileDialogFilter_Binary") : 
										SR.GetString("LoadSaveDialog_FileDialogFilter_Xml");
					oFileDialog.ShowDialog( this );

					if ( oFileDialog.FileName.Length > 0 )
					{
						this.txtFilename.Text = oFileDialog.FileName;
						this.saveLayoutLastFolder = Environment.CurrentDirectory;
					}
						
					break;
				}
			}
		}

		/// <summary>
		/// The Boolean result of LoadLayout or SaveLayout is not used; the form closes after either
		/// path, including after an error message.
		/// </summary>
		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			switch (this.dialogType)
			{
				case LoadSaveDialogType.Load:
					this.LoadLayout();
					break;

				case LoadSaveDialogType.Save:
					this.SaveLayout();
					break;
			}


			this.Close();
		}

		/// <summary>
		/// Closed fires after both OK and Cancel, so settings are saved either way.
		/// </summary>
		private void LoadSaveDialog_Closed(object sender, System.EventArgs e)
		{
			this.SaveSettingsToRegistry();

		}

		private void cmdCancel_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}

		private void LoadSaveDialog_Load(object sender, System.EventArgs e)
		{
			this.ApplySettingsFromRegistry();
		}
		#endregion Private Methods
	}
}
