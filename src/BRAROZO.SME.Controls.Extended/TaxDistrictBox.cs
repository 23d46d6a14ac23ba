/*
 * A digits-only text box for a tax district number, checked with StringValidation.IsTaxDistrict
 * whenever Text is assigned and when focus leaves. A failure shows sERRORMSG through the
 * ErrorProvider and returns focus, and each keystroke clears the indicator first.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;


namespace BRAROZO.SME.Controls.Extended
{
    /// <summary>
    /// Summary description for TaxDistrictBox.
    /// </summary>
    public class TaxDistrictBox : System.Windows.Forms.TextBox
	{
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		private const string sERRORMSG = "Invalid tax district - must be  in the range 001 to 999";
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public TaxDistrictBox()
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

		[Category("Appearance"),
		Description("The text contain in the control 2"), 
		Browsable(true)]
		public override string Text {
			get {
				return base.Text;
			}

			set {
			
				// Every value, null and empty included, goes to IsTaxDistrict. The text is stored
				// whether or not it passes, so only the error icon and the focus change mark a
				// failure.
				StringValidation SV = new StringValidation(this);
				if (SV.IsTaxDistrict(value)) 
				{
					base.Text = value;
					ErrorMessage.SetError(this, "");
				}
				else 
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					this.Focus();
				}
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			// The listed control characters bypass the digit check, which would otherwise block
			// them. Unlike TaxCodeBox, (char)27 is not among them.
			if (e.KeyChar==(char)8 || e.KeyChar==(char)3 || e.KeyChar==(char)22 || e.KeyChar==(char)24)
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


			// Only a single digit character parses, so any other key is blocked and the error is
			// shown.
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
			// An empty box is not special-cased here, so whether it may be left depends on
			// IsTaxDistrict. On failure base.OnLeave is skipped and Leave subscribers are not
			// raised.
			if (!SV.IsTaxDistrict(this.Text))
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
