using System;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for FilePathBox.
	/// </summary>
	public class FilePathBox : System.Windows.Forms.TextBox
	{
		private const string ERROR_MESSAGE = "Invalid filepath - must be a letter (a-z or A-Z) or number (0-9) or character : \\ .";				
		
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		private bool m_fileExists = false;

		public FilePathBox()
		{
			InitializeComponent();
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

		public bool FileExists
		{
			get{
				return m_fileExists;
			} 
		}

		public override int MaxLength
		{
			get{
				return base.MaxLength;
			} 
			set{
				// The value passed in is ignored and MaxLength is always 255.
				base.MaxLength = 255;
			}
		}


		[Browsable(true),Category("Appearance"),Description("The validated filepath")]
		public override string Text 
		{
			get 
			{
				return base.Text;
			}
			// Empty values clear the box and reset m_fileExists. Otherwise m_fileExists holds the
			// IsValidFilePath result of the latest value.
			set
			{							
				// don't worry if empty
				if (value != "")
				{
					StringValidation o = new StringValidation( this );
					
					// check valid file path
					m_fileExists = o.IsValidFilePath(value);
					if (m_fileExists)
					{
						ErrorMessage.SetError(this,"");
						base.Text = value;
					}
					else
					{
						ErrorMessage.SetError(this,"Could not find file '" + value + "'");
						base.Text = value;
						// The text is kept even when the file is not found; only the icon and the
						// focus request mark the problem.
						base.Focus();
					}
				}
				else
				{
					m_fileExists = false;
					base.Text = value;
				}
			}
		}

		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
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
			else if (e.KeyChar==':' || e.KeyChar=='.' || e.KeyChar=='\\')
			{
				base.OnKeyPress(e);		
			}
			else if (Char.IsLetterOrDigit(e.KeyChar))
			{
				base.OnKeyPress(e);
			}
			else	
			{
				e.Handled=true;
				ErrorMessage.SetError(this,ERROR_MESSAGE);	
			}
		}

		/// <summary>
		/// base.OnLeave is always called here, so a missing file is flagged by the icon but does
		/// not keep focus.
		/// </summary>
		protected override void OnLeave(System.EventArgs e)
		{		
			ErrorMessage.SetError(this,"");

			// only bother validating if filepath entered
			if (this.Text != "")
			{
				StringValidation o = new StringValidation( this );

				// check if valid filename
				m_fileExists = o.IsValidFilePath(this.Text);
				if (!m_fileExists)
				{
					ErrorMessage.SetError(this,"Could not find file '" + this.Text + "'");
					base.OnLeave (e);
				}
				else
				{
					ErrorMessage.SetError(this,"");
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
