/*
 * A text box for bank account numbers. Key presses are limited to digits and a few control keys,
 * and the length is fixed at 8. Whole values are checked and reformatted through StringValidation
 * both when text is assigned and when focus leaves. An invalid value stays as typed, gets an
 * ErrorProvider icon and keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AccountNoBox.
	/// </summary>
	public class AccountNoBox : TextBox 
	{
	
		private const string sERRORMSG = "Invalid account number - must be numbers (0-9)";
		private ErrorProvider ErrorMessage;

	
		private System.ComponentModel.Container components = null;
   
		public AccountNoBox()   
		{      
			InitializeComponent();
			base.Text = "";
			// This goes through the MaxLength override below, which stores 8 whatever value it is
			// given.
			base.MaxLength = 8;
		}
      
		protected override void Dispose( bool disposing )
		{
			if (disposing && components != null) 
				components.Dispose();
			
			base.Dispose( disposing );
		}
		
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
		}

		public override int MaxLength
		{
			get { return base.MaxLength; }
			// The assigned value is ignored, so no designer or caller setting can change the
			// 8-character limit.
			set { base.MaxLength = 8; }
		}
			
		[DescriptionAttribute("The formatted Bank account number")]
		[CategoryAttribute("Appearance"), BrowsableAttribute(true)]
		public override string Text
		{
			get { return base.Text; }
			set
			{
				// Null and empty values skip validation and leave any existing error icon as it
				// was.
				if ((value != "") && (value != null))
				{
					StringValidation svGeneral = new StringValidation(this);
					if (svGeneral.IsAccountNo(value.Trim()))
					{
						base.Text = svGeneral.FormatAsAccountNo(value.Trim());
						ErrorMessage.SetError(this, "");
					}
					else if (value.Trim() == "")
					{
						// Reached for a whitespace-only value that IsAccountNo did not accept; it
						// is stored as empty and the icon is cleared.
						base.Text = value.Trim();
						ErrorMessage.SetError(this, "");
					}
					else
					{
						ErrorMessage.SetError(this, sERRORMSG);
						base.Text = value;
						// Focus is taken even on a programmatic assignment, so setting invalid
						// text moves the cursor into this box.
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
			// Backspace, Cancel, Escape and the two listed char codes go to the base handler
			// unfiltered.
			if (e.KeyChar == Convert.ToChar(Keys.Back) ||
				e.KeyChar == Convert.ToChar(Keys.Cancel) ||
				e.KeyChar == Convert.ToChar(22) ||
				e.KeyChar == Convert.ToChar(24) ||
				e.KeyChar == Convert.ToChar(Keys.Escape))
					base.OnKeyPress(e);
				else if (e.KeyChar == Convert.ToChar(Keys.Return)) 
				{
					// Enter moves forward to the next control, searching nested containers and
					// wrapping around; Handled keeps the return character out of the text.
					Parent.SelectNextControl(this, true, false, true, true);
					e.Handled = true;
				}
				else
				{
				try
				{
					// int.Parse of a one-character string succeeds only for 0-9, so every other
					// character falls into the catch. The parsed number itself is never used.
					int iIsNumber = int.Parse(e.KeyChar.ToString());
					base.OnKeyPress(e);
				}
				catch
				{
					// Handled keeps the character out of the text, and base.OnKeyPress is skipped,
					// so KeyPress subscribers never see the rejected key.
					e.Handled = true;
					ErrorMessage.SetError(this, sERRORMSG);
				}
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{
			if (this.Text != "")
			{
				StringValidation svGeneral = new StringValidation(this);
				if (svGeneral.IsAccountNo(this.Text))
				{
					// Assigning through this.Text runs the setter above, which validates the
					// formatted value a second time.
					this.Text = svGeneral.FormatAsAccountNo(this.Text);
					ErrorMessage.SetError(this, "");
					base.OnLeave(e);
				}
				else
				{
					// base.OnLeave is not called here, so Leave handlers do not run until the
					// value passes.
					this.Focus();
					ErrorMessage.SetError(this, sERRORMSG);
				}
			}
			else
				base.OnLeave(e);
		}
	}
}
