/*
 * Holds a National Insurance number in a text box capped at nine characters, and checks it with
 * StringValidation.IsNINumber whenever Text is set and when focus leaves. A failed check keeps the
 * text, shows sERRORMSG through the ErrorProvider and pulls focus back. A passing check clears the
 * error.
 */
using System;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;
using System.Security.Permissions;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for NIBox.
	/// </summary>
	public class NIBox : System.Windows.Forms.TextBox
	{
		private const string sERRORMSG = "Invalid NI Number - must be in the form AB123456X";				
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		public NIBox()
		{
			// Required for Windows Form Designer support
			InitializeComponent();
			// Goes through the MaxLength override, which stores 9 whatever value it is given.
			MaxLength = 9;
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
			this.components = new System.ComponentModel.Container();
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			// 
			// ErrorMessage
			// 
			this.ErrorMessage.DataMember = null;
		}
		#endregion

		/// <summary>
		/// The formatted National Insurance Number
		/// </summary>
		[Browsable(true),Category("Appearance"),Description("The formatted National Insurance Number")]
		public override string Text 
		{
			get 
			{
				return base.Text;
			}
			set
			{				
				// Null and empty both store an empty string with no check, and any shown error
				// stays.
				if (value != "" && value != null)
				{
					StringValidation o = new StringValidation( this );
					if (o.IsNINumber (value))
					{
						base.Text = value;				
						ErrorMessage.SetError(this,"");
					}
					else
					{
						ErrorMessage.SetError(this,sERRORMSG);
						// The invalid value is still stored; only the error icon and refocus mark
						// it.
						base.Text = value;
						base.Focus();
					}
				}
				else
				{
					base.Text = "";
				}
			}
		}

		public override int MaxLength
		{
			get{
				return base.MaxLength;
			} 
			set{
				// The incoming value is ignored, so the limit stays 9.
				base.MaxLength = 9;
			}
		}

		/// <summary>
		/// Keys not listed below skip base.OnKeyPress, so KeyPress subscribers never see them, but
		/// e.Handled stays false.
		/// </summary>
		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if(e.KeyChar==(char)8) // backspace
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
			else if (e.KeyChar==(char)(32))   // spacebar
			{
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)13)  // enter
			{
				Parent.SelectNextControl (this, true, false, true, true);
				e.Handled=true;
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{		
			if (this.Text != "")
			{
				StringValidation o = new StringValidation( this );
				// Invalid text keeps focus and skips base.OnLeave, so Leave handlers run only for
				// empty or valid text.
				if (!o.IsNINumber(this.Text))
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
			else
			{
				base.OnLeave (e);
			}
		}
	}
}
