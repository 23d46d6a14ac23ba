/*
 * A text box for card numbers of up to 19 characters made of digits, spaces and '-'.
 * StringValidation.IsCreditCardNo checks the value when non-empty text is assigned and when
 * non-empty text is left. A failure shows an ErrorProvider icon, and on leave it keeps focus in
 * the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for CreditCardNoBox.
	/// </summary>
	public class CreditCardNoBox : TextBox 
	{
		private const string sERRORMSG = "Invalid account number - must be number (0-9) or character -";
		private ErrorProvider ErrorMessage;

	
		public CreditCardNoBox()   
		{      
			InitializeComponent();
			base.Text = "";
			// Goes through the MaxLength override below, which always stores 19.
			base.MaxLength = 19;
		}
      
		private void InitializeComponent()
		{
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
		}

		public override int MaxLength
		{
			get { return base.MaxLength; }
			// Whatever value is assigned, the limit is reset to 19.
			set { base.MaxLength = 19; }
		}
			
		[DescriptionAttribute("The formatted Credit card number")]
		[CategoryAttribute("Appearance"), BrowsableAttribute(true)]
		public override string Text
		{
			get { return base.Text; }
			set
			{
				if ((value != "") && (value != null))
				{
					StringValidation svGeneral = new StringValidation(this);
					if (svGeneral.IsCreditCardNo(value.Trim()))
					{
						// A valid value is stored trimmed.
						base.Text = value.Trim();
						ErrorMessage.SetError(this, "");
					}
					else
					{
						ErrorMessage.SetError(this, sERRORMSG);
						// An invalid value is stored untrimmed, and focus is pulled here even when
						// the assignment comes from code.
						base.Text = value;
						base.Focus();
					}
				}
				else
				{
					base.Text = value;
				}
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if (e.KeyChar == Convert.ToChar(Keys.Back) ||
				e.KeyChar == Convert.ToChar(Keys.Cancel) ||
				e.KeyChar == Convert.ToChar(22) ||
				e.KeyChar == Convert.ToChar(24) ||
				e.KeyChar == Convert.ToChar(Keys.Escape))
					base.OnKeyPress(e);
			else if (e.KeyChar == Convert.ToChar(Keys.Return)) 
			{
				Parent.SelectNextControl(this, true, false, true, true);
				e.Handled = true;
			} else 
			{
				try
				{
					int iIsNumber = int.Parse(e.KeyChar.ToString());
					base.OnKeyPress(e);
				}
				catch
				{
					// A space reaches this test because int.Parse(" ") throws. Char.IsNumber also
					// lets through numerals that int.Parse refused. For example, '4', ' ' and '-'
					// pass, while 'A' is refused with the icon.
					if (Char.IsNumber (e.KeyChar) || e.KeyChar == ' ' || e.KeyChar == '-')
						base.OnKeyPress (e);
					else
					{
						e.Handled = true;
						ErrorMessage.SetError(this, sERRORMSG);
					}
				}
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// Empty text leaves without a check, so a card number can be left blank.
			if (this.Text != "")
			{
				if (!svGeneral.IsCreditCardNo(this.Text))
				{
					this.Focus();
					ErrorMessage.SetError(this, sERRORMSG);
				}
				else
				{
					ErrorMessage.SetError(this, "");
					base.OnLeave(e);
				}
			}
			else
				base.OnLeave(e);
		}
	}
}
