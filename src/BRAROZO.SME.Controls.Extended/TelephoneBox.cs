using System;
using System.ComponentModel;
using System.Windows.Forms;
namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for TelephoneBox.
	/// </summary>
	public class TelephoneBox : System.Windows.Forms.TextBox
	{
		/// <summary>
		/// Fixed length; the MaxLength override below ignores the value assigned and restores this.
		/// </summary>
		private const int MAXLENGTH = 35;
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		private const string sERRORMSG = "Invalid character - must be a number (0-9) or character ( ) - +";
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public TelephoneBox()
		{
			InitializeComponent();
			base.Text = "";
			MaxLength = MAXLENGTH;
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
            this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
        }
        #endregion
    
		/// <summary>
		/// The Maximum length specified by <see cref="MAXLENGTH"/>
		/// </summary>
		public override int MaxLength { 
											get {return base.MaxLength; } 
											// Any assignment, including the designer's, resets the
											// limit to MAXLENGTH.
											set {base.MaxLength = MAXLENGTH; } 
										  }
		
		[Category("Appearance"), Browsable(true), Description("The formatted telephone number")]
		public override string Text {
			get {
				return base.Text;
			}

			set {
				StringValidation SV = new StringValidation(this);
				if(SV.IsTelephone(value))
				{
					base.Text = value;
					ErrorMessage.SetError(this, "");
					// Return skips the failure path below, which stores the same text but flags it
					// and takes focus.
					return;
				}

				ErrorMessage.SetError(this, sERRORMSG);
				base.Text = value;
				this.Focus();
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError (this, "");
			// Space is accepted here up front together with backspace, Ctrl+C/V/X and Escape.
			if (e.KeyChar==(char)8 || e.KeyChar==(char)32 || e.KeyChar==(char)3 || e.KeyChar==(char)22 || e.KeyChar==(char)24 || e.KeyChar==(char)27)
			{
				base.OnKeyPress (e);
				return;
			}
		
			if (e.KeyChar == (char)13) //return
			{ //from MoveToNextControl
				this.Parent.SelectNextControl(this, true, false, true, true);
				e.Handled=true;
				return;
			}

			try
			{
				// Digits pass; anything else falls to the catch, where only ( ) - space + are
				// allowed.
				int iTemp = int.Parse(e.KeyChar.ToString());
				base.OnKeyPress (e);
			}
			catch
			{
				// Codes 40, 41, 45, 32 and 43 are ( ) - space +; space was already allowed above.
				if (e.KeyChar==(char)40 || e.KeyChar==(char)41 || e.KeyChar==(char)45 || e.KeyChar==(char)32 || e.KeyChar==(char)43)
				{
					base.OnKeyPress(e);
				}
				else
				{
					e.Handled = true;
					ErrorMessage.SetError(this,sERRORMSG); 
				}
			}
	}

		/// <summary>
		/// Selects all on entry; Enter handlers are raised.
		/// </summary>
		protected override void OnEnter(System.EventArgs e)
		{
			this.SelectAll ();
			base.OnEnter (e);
		}

		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation SV = new StringValidation(this);
			if (!SV.IsTelephone(this.Text))
			{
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
