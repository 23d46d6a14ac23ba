using System;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;
using System.IO;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for DirectoryPathBox.
	/// </summary>
	public class DirectoryPathBox : System.Windows.Forms.TextBox
	{
		private const string ERROR_MESSAGE = "Invalid directorypath - must be a letter (a-z or A-Z) or number (0-9) or character : \\";				
		
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		private bool m_createDirectory = false;
		private bool m_directoryExists = false;
		private bool m_appendBackSlash = false;

		public DirectoryPathBox()
		{
			InitializeComponent();
			// The override setter takes an empty value as clearing the box.
			Text = "";
			MaxLength = 255;
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			// 
			// ErrorMessage
			// 
			this.ErrorMessage.DataMember = null;
		}
		#endregion

		[Category("Appearance"),Browsable(true),Description("Append trailing backslash?")]
		public bool AppendBackSlash
		{
			get{
				return m_appendBackSlash;
			} 
			set{
				m_appendBackSlash = value;
			}
		}

		public bool DirectoryExists
		{
			get{
				return m_directoryExists;
			} 
		}

		[Category("Appearance"),Browsable(true),Description("Create directory if it doesn't exist?")]
		public bool CreateDirectory
		{
			get{
				return m_createDirectory;
			} 
			set{
				m_createDirectory = value;
			}
		}
		public override int MaxLength
		{
			get{
				return base.MaxLength;
			} 
			set{
				// The value passed in is ignored and MaxLength is always 255, including the
				// assignment in the constructor.
				base.MaxLength = 255;
			}
		}


		[Browsable(true),Category("Appearance"),Description("The validated directorypath")]
		public override string Text 
		{
			get 
			{
				return base.Text;
			}
			// Non-empty values are checked with IsValidDirectoryPath and the result is kept in
			// m_directoryExists; empty values clear the box and reset m_directoryExists.
			set
			{							
				// don't worry if empty
				if (value != "")
				{
					StringValidation o = new StringValidation( this );
					
					// check valid file path
					m_directoryExists = o.IsValidDirectoryPath(value);
					if (m_directoryExists)
					{
						ErrorMessage.SetError(this,"");
						if (m_appendBackSlash)
						{
							// value is non-empty here, so indexing the last character is in range.
							// For example, "C:\Data" becomes "C:\Data\" and "C:\Data\" is left as
							// it is.
							if (value[value.Length-1] != '\\')
								value += '\\';
						}

						base.Text = value;
					}
					else
					{
						// create new directory?
						if (m_createDirectory == true)
						{
							// m_directoryExists is set to true only after this control creates the
							// folder itself.
							if (!Directory.Exists(value))
							{
								// Directory.CreateDirectory also creates any missing parent
								// folders and throws on a malformed path or denied access; such
								// exceptions leave this setter unhandled.
								Directory.CreateDirectory(value);
								m_directoryExists = true;
							}
							// append backslash
							if (m_appendBackSlash)
							{
								if (value[value.Length-1] != '\\')
									value += '\\';
							}

							base.Text = value;
						}
						// otherwise tell them
						else
						{
							// The text is still stored when the folder is not found, so the user
							// keeps what was typed while the error icon shows.
							ErrorMessage.SetError(this,"Could not find directory '" + value + "'");
							base.Text = value;
							base.Focus();
						}
					}
				}
				else
				{
					m_directoryExists = false;
					base.Text = value;
				}
			}
		}

		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			// Characters 3, 22 and 24 are what Ctrl+C, Ctrl+V and Ctrl+X produce; passing them
			// lets clipboard shortcuts work. Pasted text is not filtered key by key, so only the
			// leave and setter checks see it.
			if(e.KeyChar==(char)8) // backspace
			{
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(32))  // space
			{
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(3))  // copy
			{
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(22))  // paste
			{
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)(24))   // cut
			{
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)(27))   // escape
			{
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)13)  // enter
			{
				base.Parent.SelectNextControl(this, true, false, true, true);
				e.Handled=true;
			}
			else if (e.KeyChar==':' || e.KeyChar=='\\')
			{
				base.OnKeyPress(e);		
			}
			else if (Char.IsLetterOrDigit(e.KeyChar))
			{
				// Char.IsLetterOrDigit accepts Unicode letters and digits, not only a-z and 0-9.
				base.OnKeyPress(e);
			}
			else	
			{
				e.Handled=true;
				ErrorMessage.SetError(this,ERROR_MESSAGE);	
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{		
			ErrorMessage.SetError(this,"");

			// only bother validating if directorypath entered
			if (this.Text != "")
			{
				StringValidation o = new StringValidation( this );

				// check if valid directory
				m_directoryExists = o.IsValidDirectoryPath(this.Text);
				if (!m_directoryExists)
				{
					// try create new directory
					if (m_createDirectory == true)
					{
						if (!Directory.Exists(this.Text))
						{
							Directory.CreateDirectory(this.Text);
							m_directoryExists = true;
						}
						// append backslash
						if (m_appendBackSlash)
						{
							if (this.Text[this.Text.Length-1] != '\\')
								this.Text += '\\';
						}											
						base.OnLeave(e);
					}	
					// otherwise tell them
					else
					{
						ErrorMessage.SetError(this,"Could not find directory '" + this.Text + "'");
						base.OnLeave(e);
					}
				}
				else
				{
					ErrorMessage.SetError(this,"");
					// append backslash
					if (m_appendBackSlash)
					{
						if (this.Text[this.Text.Length-1] != '\\')
							this.Text += '\\';
					}	
					base.OnLeave (e);
				}
			}
			else
			{
				base.OnLeave (e);
			}
		}
	}
}
