using System;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for DecimalBoxPosNeg.
	/// </summary>
	public class DecimalBoxPosNeg : System.Windows.Forms.TextBox
	{
		private const string sERRORMSG = "Invalid decimal value - must be a decimal number (eg: 1.23)";				
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		private int nDecimalPlaces = 2;


		/// <summary>
		/// Constructor
		/// </summary>
		public DecimalBoxPosNeg()
		{
			// Required for Windows Form Designer support
			InitializeComponent();
			// Starting text matches the default of two decimal places.
			base.Text = "0.00";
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
		/// The text contain in the control 2
		/// </summary>
		[Browsable(true),Category("Appearance"),Description("The text contain in the control 2")]
		public override string Text 
		{
			get 
			{
				return base.Text;
			}
			// The setter always starts from "0.00", so null, empty or non-decimal values leave
			// "0.00" rather than the text passed in. Valid values are reformatted to
			// nDecimalPlaces.
			set
			{									
				// default to this
				base.Text = "0.00";
				
				// only worry if not null or empty
				if (value != null && value != "")
				{
					StringValidation o = new StringValidation( this );
					if (o.IsDecimal(value))
						base.Text = o.FormatAsNumber(value, nDecimalPlaces, 0, 0);
				}
			}
		}

		/// <summary>
		/// Format Extensions replaces Format gets sets display Formats
		/// </summary>
		[Category("Appearance"),Browsable(true),Description("Format Extensions replaces Format gets sets display Formats")]
		public int DecimalPlaces
		{
			get{
				return nDecimalPlaces;
			} 
			set
			{
				nDecimalPlaces = value;
			}
		}
		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			// Each keypress first clears the error icon, because SetError with an empty message
			// removes it, so the icon only reflects the key just rejected.
			ErrorMessage.SetError(this, "");
			if(e.KeyChar==(char)8)
			{
				base.OnKeyPress(e);
			}
			else if(e.KeyChar==(char)13)
			{
				// Enter moves focus and is marked handled so no character is inserted; tabStopOnly
				// is false here, so controls that are not tab stops can also receive focus.
				Parent.SelectNextControl (this, true, false, true, true);
				e.Handled=true;
			}
			else
			{
				try
				{
					// int.Parse of one character succeeds only for a digit; every other key lands
					// in the catch, which decides whether '.' or '-' may pass.
					int i=int.Parse(e.KeyChar.ToString());
					//Call default OnKeyPress...
					base.OnKeyPress(e);
				}
				catch
				{
					// if there is not already a decimal point entered default OnKeyPress if 
					// this entry is a decimal point or minus sign.
					if(this.Text.IndexOf(".", 0, this.Text.Length) == -1)
						if (e.KeyChar.ToString() == "." || e.KeyChar.ToString()=="-")
							base.OnKeyPress(e);
					else				
					{
						e.Handled=true;
						ErrorMessage.SetError(this,sERRORMSG);	
					}	
					else
					{
						// Once the text holds a '.', the only non-digit still accepted is '-'.
						if (e.KeyChar.ToString() != "-")
						{	
							e.Handled=true;
							ErrorMessage.SetError(this,sERRORMSG);	
						}
					}
				}
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{			
			StringValidation o = new StringValidation( this );
			// The result goes through the Text setter, so text that FormatAsNumber cannot turn
			// into a decimal ends up as "0.00".
			this.Text = this.Text = o.FormatAsNumber (this.Text, nDecimalPlaces, 0, 0);
			ErrorMessage.SetError(this,"");
			base.OnLeave (e);
		}
	}
}
