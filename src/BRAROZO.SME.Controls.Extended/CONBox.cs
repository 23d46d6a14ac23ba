/*
 * A text box for ECON or SCON numbers of up to 9 characters: a prefix letter chosen by TypeOfCON,
 * then digits, then a letter in ninth place. Key presses enforce that shape by looking at the
 * current text length. StringValidation.IsCONType checks the whole value on assignment and on
 * leaving, and a failure shows an ErrorProvider icon and keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for ConBox.
	/// </summary>
	public class CONBox : TextBox 
	{
		private ErrorProvider ErrorMessage;

		private System.ComponentModel.Container components = null;
		/// <summary>
		/// This message is used until TypeOfCON is set; setting that property replaces it with a
		/// shorter one.
		/// </summary>
		private string sERRORMSG = "Invalid ECON number - must be in the range E3000000A-E3999999Z";
		/// <summary>
		/// The prefix letter passed to IsCONType and compared with the first typed key; the
		/// TypeOfCON setter keeps it in step with oCONType.
		/// </summary>
		private string sCONType = "E";
		private CONType oCONType = CONType.ECON;

		public enum CONType
		{
			ECON,
			SCON
		}

		public CONBox()   
		{      
			InitializeComponent();
			this.MaxLength = 9;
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
				// Every value is checked, empty included; whether an empty value passes is decided
				// by IsCONType.
				if (svGeneral.IsCONType(value, sCONType))
				{
					base.Text = value;
					ErrorMessage.SetError(this, "");
				}
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					base.Focus();
				}
			}
		}

		[DescriptionAttribute("The type of CON Box, either ECON or SCON")]
		[CategoryAttribute("Behavior"), BrowsableAttribute(true)]
		public CONType TypeOfCON
		{
			get { return oCONType; }
			set
			{
				// sCONType and sERRORMSG change only here, so every later key, assignment and
				// leave check follows the chosen type.
				oCONType = value;
				switch (oCONType)
				{
					case (CONType.ECON) :
						sCONType = "E";
						sERRORMSG = "Invalid ECON number";
						break;
					case (CONType.SCON) :
						sCONType = "S";
						sERRORMSG = "Invalid SCON number";
						break;
					default :

						break;
				}
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			if (e.KeyChar == Convert.ToChar(Keys.Back) ||
				e.KeyChar == Convert.ToChar(Keys.Cancel) ||
				e.KeyChar == Convert.ToChar(22) ||
				e.KeyChar == Convert.ToChar(24))
					base.OnKeyPress(e);
			else if (e.KeyChar == Convert.ToChar(Keys.Return)) 
			{
				Parent.SelectNextControl(this, true, false, true, true);
				e.Handled = true;
			}
			else
			{
				// The prefix is accepted in either case, because 'e' upper-cased equals "E", but
				// the character is inserted exactly as typed.
				if (e.KeyChar.ToString().ToUpper() == this.sCONType &&	this.Text.Length == 0)
					base.OnKeyPress(e);
				else
				{
					if ((e.KeyChar >= 'A') && (e.KeyChar <= 'Z') ||
						(e.KeyChar >= 'a') && (e.KeyChar <= 'z'))
					{
						// A letter is kept only when 8 characters are already present, which makes
						// it the ninth. A letter in any other place drops to the digit test and is
						// refused. Trace for E3000000A: 'E' at length 0, digits at lengths 1 to 7,
						// then 'A' at length 8.
						if (this.Text.Length == 8)
						{
							base.OnKeyPress(e);		
							return;
						}
					}
					// Once the prefix is in, any digit is accepted; before it, every key that is
					// not the prefix is refused with the icon.
					if (this.Text.Length > 0)
					{
						try
						{
							int iIsNumber = int.Parse(e.KeyChar.ToString());
							base.OnKeyPress(e);
						}
						catch
						{
							e.Handled = true;
							ErrorMessage.SetError(this, sERRORMSG);
						}
					}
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
			// This uses the same prefix as the key checks, so changing TypeOfCON changes what
			// counts as valid here too.
			if (!svGeneral.IsCONType(this.Text, this.sCONType))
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


	}
}
