/*
 * A right-aligned text box for currency amounts that filters keystrokes, reformats its text when
 * assigned or left, and shows an ErrorProvider icon on bad input. StringValidation, created fresh
 * for each check with this control, does the validating and formatting. Leaving the box sends its
 * text back through the Text setter.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	public class CurrencyBox : System.Windows.Forms.TextBox
	{
		private string ERROR_MESSAGE;
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		private bool m_allowNegative;

		public CurrencyBox()
		{
			m_allowNegative = false;
			this.InitializeComponent();
			ERROR_MESSAGE = "Invalid currency - must be a number (0-9)";
			// Starts at zero formatted with the current culture's currency format, for example
			// "$0.00" in en-US.
			base.Text = (new decimal(0)).ToString("C");
			base.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
			base.MaxLength = 16; 
		}

		private void InitializeComponent()
		{
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
		}

		public bool AllowNegative
		{
			get
			{
				return m_allowNegative;
			}
			set
			{
				m_allowNegative = value;
			}
		}

		[BrowsableAttribute(true), CategoryAttribute("Appearance"), 
			DescriptionAttribute("The formatted currency value")] 
		public override string Text
		{  
			get
			{
				return base.Text;
			}
			set
			{
				// Resetting to formatted zero first means a null or empty value leaves the box
				// showing zero.
				base.Text = (new decimal(0)).ToString("C");
				if (value != null && value != "")
				{
					StringValidation wordChecker = new StringValidation(this);
					if (wordChecker.IsCurrency(value) == true)
					{
						base.Text = wordChecker.FormatAsCurrency(value);
						ErrorMessage.SetError(this, "");
					}
					else
					{
						ErrorMessage.SetError(this, ERROR_MESSAGE);
						// Rejected input stays as typed, with the error icon, so the user can
						// correct it.
						base.Text = value;
						base.Focus();
					}
				}
			}
		}

		public override int MaxLength
		{
			get
			{
				return base.MaxLength;
			}
			set
			{
				// Any value assigned is replaced by 16.
				base.MaxLength = 16;
			}
		}

		public decimal DecimalValue
		{
			get
			{
				StringValidation wordChecker = new StringValidation(this);

				return wordChecker.FormatCurrencyAsDecimal(base.Text);
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			// Backspace, space, Ctrl+C, Ctrl+V, Ctrl+X and Escape pass through unchecked.
			if (e.KeyChar == 8 || e.KeyChar == 32 || e.KeyChar == 3 || e.KeyChar == 22 || e.KeyChar == 24 || e.KeyChar == 27)
				base.OnKeyPress(e);
			else if (e.KeyChar == 13)
			{
				// Enter moves focus to the next control and is marked handled, so no character
				// reaches the box.
				base.Parent.SelectNextControl(this, true, true, true, true);
				e.Handled = true;
			}
			else
			{
				StringValidation wordChecker = new StringValidation(this);
				// A minus sign passes only when AllowNegative is true; '.' always passes here.
				if (wordChecker.IsCurrency(e.KeyChar.ToString()) == true || e.KeyChar == '.' || IsNegativeValue(e.KeyChar))
					base.OnKeyPress(e);
				else
				{
					e.Handled = true;
					ErrorMessage.SetError(this,ERROR_MESSAGE);
				}

			}
		}

		private bool IsNegativeValue(char keyChar)
		{
			bool bRetVal=false;
			
			if (m_allowNegative && keyChar == '-')
			{
				bRetVal = true;
			}
			return bRetVal;
		}
		protected override void OnLeave(EventArgs e)
		{	
			ErrorMessage.SetError(this,"");
			try
			{
				StringValidation wordChecker= new StringValidation(this);
				// Assigning through this.Text runs the setter's validation; if anything throws,
				// base.OnLeave is skipped and the error icon is shown.
				this.Text=wordChecker.FormatAsCurrency(this.Text);
				base.OnLeave (e);
			}
			catch
			{
				ErrorMessage.SetError(this,ERROR_MESSAGE);
			}
		}
	}
}
