using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for MoneyBoxPosiive.
	/// </summary>
	public class MoneyBoxPositive : System.Windows.Forms.TextBox
	{
		private const string sERRORMSG = "Invalid decimal value - must be a positive decimal number (eg: 1.23)";				
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// decimal places as integer
		/// </summary>	
		private int nDecimalPlaces = 2;

		/// <summary>
		/// Constructor
		/// </summary>
		public MoneyBoxPositive()
		{
			// Required for Windows Form Designer support
			InitializeComponent();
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
			set
			{					
				// Null gives "0.00". Empty or non-decimal values write nothing and leave the
				// current text.
				if (value != null)
				{				
					// it is actually either zero, blank or it is a decimal
					if (value != "")
					{
						StringValidation o = new StringValidation( this );
						if (o.IsDecimal(value))
							base.Text = o.FormatAsNumber(value, nDecimalPlaces, 0, 0);				
					}
				}
				else
				{
					base.Text = "0.00";
				}
			}
		}

		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if(e.KeyChar==(char)8)
			{
				// backspace
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(32))
			{
				// space
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(3))
			{
				// copy
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(22))
			{
				// paste
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)(24))
			{
				// cut
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)13)
			{
				// enter
				Parent.SelectNextControl (this, true, true, true, true);
				e.Handled=true;
			}
			else
			{
				try
				{
					int i=int.Parse(e.KeyChar.ToString());
					//Call default OnKeyPress...
					base.OnKeyPress(e);
				}
				catch
				{
					// if there is not already a decimal point entered default OnKeyPress if 
					// this entry is a decimal point.
					if(this.Text.IndexOf(".", 0, this.Text.Length) == -1)
						if (e.KeyChar.ToString() == ".")
							base.OnKeyPress(e);
					else				
					{
						e.Handled=true;
						ErrorMessage.SetError(this,sERRORMSG);	
					}	
					else
					{
						e.Handled=true;
						ErrorMessage.SetError(this,sERRORMSG);	
					}
				}
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{			
			StringValidation o = new StringValidation( this );
			// An empty FormatAsPositiveNumber result marks the text invalid. Focus is requested
			// and base.OnLeave is skipped, so Leave handlers do not run.
			if (o.FormatAsPositiveNumber (this.Text, nDecimalPlaces) == "")
			{
				this.Text = "";
				ErrorMessage.SetError(this,sERRORMSG);
				base.Focus();	
			}
			else
			{
				// format as positive number
				this.Text = o.FormatAsPositiveNumber(this.Text, nDecimalPlaces);
				ErrorMessage.SetError(this,"");
				base.OnLeave (e);
			}
		}
	}
}
