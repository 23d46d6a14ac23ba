/*
 * A text box for a tax reference whose keys are limited to ASCII letters, digits and spaces after
 * the first character. On leaving, the text must pass IsAlphaNumeric, be at most 10 characters
 * long and not start with a space. The error text is an editable field, exposed as ErrorString,
 * which OnLeave overwrites with a specific message for the length and leading-space cases.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for TaxRefBox.
	/// </summary>
	public class TaxRefBox : System.Windows.Forms.TextBox
	{
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		/// <summary>
		/// Not const, because ErrorString and OnLeave both replace it, and a replaced message stays
		/// in use for later key and Text errors.
		/// </summary>
		private string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or number (1-9)";
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public TaxRefBox()
		{
			InitializeComponent();
		}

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
			this.components = new System.ComponentModel.Container();
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
		}
		#endregion

		[Browsable(true), Category("Appearance"), Description("The text contain in the control 2")]
		public override string Text 
		{
			get {
				return base.Text;
			}

			set {

				StringValidation SV = new StringValidation(this);
				// The value is stored either way, and only a failure sets the error and pulls
				// focus.
				if (SV.IsAlphaNumeric (value))
				{
					base.Text = value;
				}
				else 
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					this.Focus();
				}
			}
		}

		[Browsable(true), Category("Appearance"), Description("Error message to be displayed")]
		public string ErrorString 
		{
			get {
				return sERRORMSG;
			}
				
			set {
				sERRORMSG = value;
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if (e.KeyChar==(char)8 || e.KeyChar==(char)3 || e.KeyChar==(char)22 || e.KeyChar==(char)24)
			{
				base.OnKeyPress (e);
				return;
			}

			// TextLength is the length of the whole text, so a space can still be typed at the
			// start of non-empty text by moving the caret; the StartsWith check in OnLeave catches
			// that case.
			if (e.KeyChar == (char)32 && this.TextLength>0)  //space after the first character
			{
				base.OnKeyPress(e);
				return;
			}
		
			if (e.KeyChar == (char)13) //return
			{ //from MoveToNextControl
				this.Parent.SelectNextControl(this, true, false, true, true);
				e.Handled=true;
				return;
			}

			// Only ASCII letters pass here. Any other letter falls through to the digit check and
			// is blocked.
			if((e.KeyChar >= 'A' && e.KeyChar <= 'Z') ||
				(e.KeyChar >= 'a' && e.KeyChar <= 'z'))
			{
				base.OnKeyPress (e);
				return;
			}

			try
			{
				int iTemp = int.Parse(e.KeyChar.ToString());
				base.OnKeyPress (e);
			}
			catch 
			{
				e.Handled = true;
				ErrorMessage.SetError(this,sERRORMSG);
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation SV = new StringValidation(this);
			// The checks run in order and the first failure wins: IsAlphaNumeric, then more than
			// 10 characters, then a leading space. base.OnLeave runs only when all three pass.
			if (!SV.IsAlphaNumeric(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this,sERRORMSG);
			}
			else if(this.Text.Length>10)
			{
				sERRORMSG = "The Tax reference must contain up to 10 alpha numeric characters";
				this.Focus();
				ErrorMessage.SetError(this,sERRORMSG);
			}
			else if(this.Text.StartsWith(" "))
			{
				sERRORMSG = "The Tax reference must start with an alpha numeric character";
				this.Focus();
				ErrorMessage.SetError(this,sERRORMSG);
			}
			else 
			{
				ErrorMessage.SetError(this, "");
				base.OnLeave (e);
			}
		}

	}
}
