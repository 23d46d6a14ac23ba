using System;
using System.Windows;
using System.Windows.Forms;
using System.ComponentModel;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for MoneyBox.
	/// </summary>
	public class MoneyBox : System.Windows.Forms.TextBox
	{
		private const string sERRORMSG = "Invalid decimal value - must be a decimal number (eg: 1.23)";				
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
		/// Defaults to false, so negatives are allowed until StopNegatives is set.
		/// </summary>
		private bool bStopNegatives;
		private int m_truncatePlaces = 0;

		/// <summary>
		/// Constructor
		/// </summary>
		public MoneyBox()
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
		/// Passed as the last argument to every FormatAsNumber call in this class; it defaults to
		/// 0.
		/// </summary>
		[Browsable(true),Category("Appearance"),Description("Truncates the")]
		public int TruncatePlaces
		{
			get{
				return m_truncatePlaces;
			} 
			set{
				m_truncatePlaces = value;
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

		/// <summary>
		/// Allow negatives or not
		/// </summary>
		[Category("Appearance"),Browsable(true),Description("Allow negatives or not")]
		public bool StopNegatives
		{
			get{
				return bStopNegatives;
			} 
			set
			{
				// Changing the flag reformats the current text at once. The result is written to
				// base.Text, bypassing the override setter.
				bStopNegatives = value;
				if (this.Text.Trim().ToString() != "")
				{
					StringValidation o = new StringValidation( this );
					if (o.IsDecimal(this.Text))
						base.Text = o.FormatAsNumber(this.Text, nDecimalPlaces, 0, m_truncatePlaces);				
				}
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
			// Null gives "0.00". Empty or non-decimal values write nothing, so setting "abc"
			// leaves the previous text.
			set
			{					
				if (value != null)
				{				
					// it is actually either zero, blank or it is a decimal
					if (value != "")
					{
						StringValidation o = new StringValidation( this );
						if (o.IsDecimal(value))
							base.Text = o.FormatAsNumber(value, nDecimalPlaces, 0, m_truncatePlaces);				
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
			// ignore keys pressed when read only
			if (this.ReadOnly)
			{
				// call base functionality
				base.OnKeyPress (e);
				return;
			}

			ErrorMessage.SetError(this, "");
			if(e.KeyChar==(char)8)
			{
				// backspace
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
					// Only a single digit parses. Space and all other non-digits fall into the
					// catch.
					int i=int.Parse(e.KeyChar.ToString());
					//Call default OnKeyPress...
					base.OnKeyPress(e);
				}
				catch
				{
					// if there is not already a decimal point entered default OnKeyPress if 
					// this entry is a decimal point.
					if(this.Text.IndexOf(".", 0, this.Text.Length) == -1)
						if (!bStopNegatives)
						{
							if (e.KeyChar.ToString() == "." || e.KeyChar.ToString()=="-")
								base.OnKeyPress(e);
							else				
							{
								e.Handled=true;
								ErrorMessage.SetError(this,sERRORMSG);	
							}
						}
						else
						{
							if (e.KeyChar.ToString() == ".")
								base.OnKeyPress(e);
							else				
							{
								e.Handled=true;
								ErrorMessage.SetError(this,sERRORMSG);	
							}
						}
					else
					{
						// After a '.', with StopNegatives set, every non-digit is dropped silently
						// without the error icon.
						if (bStopNegatives)
							e.Handled=true;
						else				
						{
							if (e.KeyChar.ToString() != "-")
							{	
								e.Handled=true;
								ErrorMessage.SetError(this,sERRORMSG);	
							}
						}
					}	
				}
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{			
			// use format as number function with optional truncation
			StringValidation o = new StringValidation( this );
			// An empty FormatAsNumber result is treated as unparseable. Blank text becomes "0.00"
			// with no error; other bad text becomes "0.00" with the error and a focus request.
			if (o.FormatAsNumber (this.Text, nDecimalPlaces, 0, m_truncatePlaces) == "")
			{
				if (this.Text == "")
				{
					// blank - set to zero
					this.Text = "0.00";
					base.OnLeave (e);
				}
				else
				{
					this.Text = "0.00";
					ErrorMessage.SetError(this,sERRORMSG);
					base.Focus();	
				}
			}
			else
			{
				// format as number - include truncation if required
				this.Text = o.FormatAsNumber(this.Text, nDecimalPlaces, 0, m_truncatePlaces);
				ErrorMessage.SetError(this,"");
				base.OnLeave (e);
			}
		}
	}
}
