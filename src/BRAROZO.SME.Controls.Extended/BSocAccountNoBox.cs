/*
 * A text box for BSoc account numbers of up to 18 characters. Key presses allow digits, letters,
 * space and & ' * , . - ( ). The whole value is checked through StringValidation.IsBSocAccountNo
 * when non-empty text is assigned or left. The getter trims surrounding spaces, so validation and
 * callers see the trimmed value.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for BSocAccountNoBox.
	/// </summary>
	public class BSocAccountNoBox : TextBox 
	{
		private const string sERRORMSG = "Invalid account number - must be number (0-9) or character a-z A-Z & ' * , . - ( )";
		private ErrorProvider ErrorMessage;

		public BSocAccountNoBox()   
		{      
			InitializeComponent();
			base.Text = "";
			// Goes through the MaxLength override below, which always stores 18.
			base.MaxLength = 18;
		}
      
		private void InitializeComponent()
		{
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
		}

		public override int MaxLength
		{
			get { return base.MaxLength; }
			// The incoming value is ignored; the limit stays at 18.
			set { base.MaxLength = 18; }
		}
			
		[DescriptionAttribute("The formatted BSoc account number")]
		[CategoryAttribute("Appearance"), BrowsableAttribute(true)]
		public override string Text
		{
			// Trimming here means OnLeave and callers see "12 " as "12", even though the
			// underlying box may still hold the spaces.
			get { return base.Text.Trim(); }
			set
			{
				if ((value != "") && (value != null))
				{
					StringValidation svGeneral = new StringValidation(this);
					if (svGeneral.IsBSocAccountNo(value.Trim()))
					{
						// Both branches store the trimmed value, so non-empty assigned text never
						// keeps leading or trailing spaces.
						base.Text = value.Trim();
						ErrorMessage.SetError(this, "");
					}
					else
					{
						ErrorMessage.SetError(this, sERRORMSG);
						base.Text = value.Trim();
						// Focus is pulled here even when invalid text is assigned from code.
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
			if (e.KeyChar == Convert.ToChar(Keys.Back) || e.KeyChar == Convert.ToChar(Keys.Cancel) || e.KeyChar == Convert.ToChar(22) || e.KeyChar == Convert.ToChar(24) || e.KeyChar == Convert.ToChar(Keys.Escape) || e.KeyChar == Convert.ToChar (Keys.Space))
				base.OnKeyPress(e);
			else if (e.KeyChar == Convert.ToChar(Keys.Return)) 
			{
				// Enter advances focus and is kept out of the text.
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
					// Char.IsLetter admits any Unicode letter, and Char.IsNumber admits numerals
					// that int.Parse refused, so this test is wider than ASCII.
					if (Char.IsLetter (e.KeyChar) || Char.IsNumber (e.KeyChar) || e.KeyChar == '&' || e.KeyChar.ToString() == "'" || e.KeyChar == '*' || e.KeyChar == ',' || e.KeyChar == '.' || e.KeyChar == '-' || e.KeyChar == '(' || e.KeyChar == ')')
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
			// The Text getter is trimmed, so whitespace-only text counts as empty and leaves
			// without a check.
			if (this.Text != "")
			{
				StringValidation svGeneral = new StringValidation(this);
				if (!svGeneral.IsBSocAccountNo(this.Text))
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
