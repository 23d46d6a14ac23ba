using System;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for IRBox.
	/// </summary>
	public class IRBox : System.Windows.Forms.TextBox
	{
		private const string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or number (1-9) or character (. , @)";
		/// <summary>
		/// ErrorMessage is public, so code outside the control can set or clear this icon.
		/// </summary>
		public System.Windows.Forms.ErrorProvider ErrorMessage;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public IRBox()
		{
			// Required for Windows Form Designer support
			InitializeComponent();

			base.Text = "";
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
			return;
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
		}
		#endregion

		/// <summary>
		/// The text contain in the control 2
		/// </summary>
		[Browsable(true),Category("Appearance"),Description("The text contain in the control 2")]
		public override string Text 
		{
			get 
			{
				return base.Text;
			}
			// The value is stored whether or not it passes IsAlphaNumericChar. A failing value
			// shows the error and requests focus.
			set
			{
				StringValidation o = new StringValidation( this );
				if (o.IsAlphaNumericChar(value))
				{
					base.Text = value;				
				}
				else
				{
					ErrorMessage.SetError(this,sERRORMSG);
					base.Text = value;
					base.Focus();
				}
			}
		}

		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if(e.KeyChar==(char)8)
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
			else if (e.KeyChar==(char)13)
			{
				Parent.SelectNextControl (this, true, false, true, true);
				e.Handled=true;
			}
			else if (e.KeyChar>='A' && e.KeyChar<='Z' || e.KeyChar>='a' && e.KeyChar<='z')
			{
				base.OnKeyPress(e);
			}
			else
			{
				try
				{
					// This succeeds only for a single digit 0-9, including 0.
					int i=int.Parse(e.KeyChar.ToString());
					//Call default OnKeyPress...
					base.OnKeyPress(e);
				}
				catch
				{
					if (e.KeyChar.ToString() == "@" ||  e.KeyChar.ToString() == "." || e.KeyChar.ToString() == ",")
						base.OnKeyPress(e);
					else				
					{
						e.Handled=true;
						ErrorMessage.SetError(this,sERRORMSG);	
					}				
				}
			}
		}

		/// <summary>
		/// Entering the box selects all text, so typing replaces it.
		/// </summary>
		protected override void OnEnter(System.EventArgs e)
		{			
			base.SelectAll();
			base.OnEnter(e);
		}

		protected override void OnLeave(System.EventArgs e)
		{		
			StringValidation o = new StringValidation( this );
			// Text failing IsAlphaNumericChar keeps focus and skips base.OnLeave.
			if (!o.IsAlphaNumericChar(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this,sERRORMSG);
			}
			else
			{
				ErrorMessage.SetError(this,"");
				base.OnLeave (e);
			}
		}
	}
}
