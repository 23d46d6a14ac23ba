/*
 * A text box for ASCII letters, digits and space. The text is checked with
 * StringValidation.IsAlphaNumeric on assignment and on leaving. The error message is exposed
 * through ErrorString, so forms can change it. A failed check shows an ErrorProvider icon, and on
 * leave it keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AlphaNumericBox.
	/// </summary>
	public class AlphaNumericBox : TextBox 
	{
		/// <summary>
		/// This field is not const, so ErrorString can replace it; later key, assignment and leave
		/// errors all show the new text.
		/// </summary>
		private string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or number (1-9)";
		private ErrorProvider ErrorMessage;

    
		
		private System.ComponentModel.Container components = null;
   
		public AlphaNumericBox()   
		{      
			// The text is not reset here, so the box starts with TextBox's default text.
			InitializeComponent();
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

		[DescriptionAttribute("The text contain in the control 2")]
		[CategoryAttribute("Appearance"), BrowsableAttribute(true)]
		public override string Text
		{
			get { return base.Text; }
			set
			{
				StringValidation svGeneral = new StringValidation(this);
				// A valid value does not clear an existing icon in this setter; the next key press
				// or a successful leave clears it.
				if (svGeneral.IsAlphaNumeric(value))
					base.Text = value;
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					// Focus is pulled here even when invalid text is assigned from code.
					base.Focus();
				}
			}
		}

		[DescriptionAttribute("Error message to be displayed")]
		[CategoryAttribute("Appearance"), BrowsableAttribute(true)]
		public string ErrorString
		{
			get { return sERRORMSG; }
			set { sERRORMSG = value; }
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if (e.KeyChar == Convert.ToChar(Keys.Back) || 
				e.KeyChar == Convert.ToChar(Keys.Space) ||
				e.KeyChar == Convert.ToChar(Keys.Cancel) ||
				e.KeyChar == Convert.ToChar(22) ||
				e.KeyChar == Convert.ToChar(24) ||
				e.KeyChar == Convert.ToChar(Keys.Escape))
					base.OnKeyPress(e);
				else if (e.KeyChar == Convert.ToChar(Keys.Return)) 
				{
					// Enter always advances focus and is kept out of the text.
					Parent.SelectNextControl(this, true, false, true, true);
					e.Handled = true;
				}
				else if ((e.KeyChar >= 'A') && (e.KeyChar <= 'Z') ||
						(e.KeyChar >= 'a') && (e.KeyChar <= 'z'))
							base.OnKeyPress(e);
						else
						{
							try
							{
								// Only 0-9 parse as a single character, so punctuation such as '.'
								// or '@' lands in the catch and is refused.
								int iIsNumber = int.Parse(e.KeyChar.ToString());
								base.OnKeyPress(e);
							}
							catch
							{
								e.Handled = true;
								ErrorMessage.SetError(this, sERRORMSG);
							}
						}
		}

		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// Empty text is passed to IsAlphaNumeric as well; there is no blank-value shortcut.
			if (!svGeneral.IsAlphaNumeric(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this, sERRORMSG);
			}
			else
			{
				ErrorMessage.SetError(this, "");
				// Leave handlers run only after a passing check.
				base.OnLeave(e);
			}
		}
	}
}
