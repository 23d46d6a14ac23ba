/*
 * An upper-case text box for tax codes. It filters keystrokes to digits and a set of letters that
 * depends on the year, then checks the whole code with StringValidation whenever Text is assigned
 * and when focus leaves. TaxYear picks the rule: below 2005 (including the default 0) it uses
 * IsTaxCode2004 and a letter set that also admits A and H, otherwise IsTaxCode. A failure shows
 * sERRORMSG through the ErrorProvider and pulls focus back, and each keystroke first clears the
 * indicator.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for TaxCodeBox.
	/// </summary>
	public class TaxCodeBox : System.Windows.Forms.TextBox
	{
		/// <summary>
		/// Created in InitializeComponent, which the constructor calls first, because the key,
		/// Leave and Text handlers all write to it.
		/// </summary>
		public System.Windows.Forms.ErrorProvider ErrorMessage;
		/// <summary>
		/// Only read to choose between the two rule sets, so changing it does not recheck text
		/// already in the box.
		/// </summary>
		private int m_iYear = 0;
		private const string sERRORMSG = "Invalid tax code";
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public TaxCodeBox()
		{
            InitializeComponent();
			// Writes through base.Text and skips the validating override, so the box starts empty
			// with no error shown.
			base.Text = "";
			// Typed letters are stored upper-case, and the key filter also upper-cases before its
			// switch, so 'a' and 'A' are treated alike.
			CharacterCasing = CharacterCasing.Upper;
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
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
			this.MaxLength = 7;
		}
        #endregion
    
		public int TaxYear { get=>m_iYear;set=>m_iYear = value; }

		[Browsable(true), Category("Appearance"), Description("The formatted Tax code")]
		public override string Text {
			get {
				return base.Text;
			}

			set {
				// Null or empty clears the current text and any error shown.
				if (value == "" || value == null)
				{
					base.Text = "";
					ErrorMessage.SetError(this, "");
				}
				if (value != "" && value != null)
				{
					// A valid value is stored trimmed. An invalid one is stored exactly as given,
					// with the error shown and focus pulled back, so the user sees what was
					// rejected.
					StringValidation SV = new StringValidation(this);
					if (m_iYear < 2005)
					{
						if (SV.IsTaxCode2004(value.Trim()))
						{
							base.Text = value.Trim();
							ErrorMessage.SetError(this, "");
						}
						else
						{
							ErrorMessage.SetError(this, sERRORMSG);
							base.Text = value;
							this.Focus();
						}
					}
					else
					{
						if (SV.IsTaxCode(value.Trim()))
						{
							base.Text = value.Trim();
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
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			// These control characters would fail the int.Parse check below and be blocked, so
			// they go straight to the base handler.
			if (e.KeyChar==(char)8 || e.KeyChar==(char)3 || e.KeyChar==(char)22 || e.KeyChar==(char)24 || e.KeyChar==(char)27)
			{
				base.OnKeyPress (e);
				return;
			}
		
			if (e.KeyChar == (char)13) //return
			{ //from MoveToNextControl
				// Enter moves to the next control (forward, not limited to tab stops, into nested
				// containers, wrapping around) and is marked handled so nothing is inserted. This
				// needs a non-null Parent.
				this.Parent.SelectNextControl(this, true, false, true, true);
				e.Handled=true;
				return;
			}

			char cChar = System.Char.ToUpper(e.KeyChar);
			// Letters are allowed per character, not per position. The full format is only checked
			// by StringValidation on Text assignment and on Leave.
			if (m_iYear < 2005)
			{
				switch(cChar)
				{
					case 'T' :
					case 'L' :
					case 'P' :
					case 'V' :
					case 'Y' :
					case 'A' :
					case 'J' :
					case 'H' :
					case 'B' :
					case 'R' :
					case 'D' :
					case 'N' :
					case 'F' :
					case 'K' :
					case 'S' :
						base.OnKeyPress (e);
						break;
					default :
					{
						try
						{
							// int.Parse succeeds for a single digit character and throws for
							// anything else, such as '-' or a space, so the catch blocks the key
							// and flags the error.
							int iTemp = int.Parse(e.KeyChar.ToString());
							base.OnKeyPress (e);
						}
						catch
						{
							e.Handled = true;
							ErrorMessage.SetError(this,sERRORMSG);
						}
						break;
					}
				}
			}
			else
			{
				// Same filter as above, but A and H are not admitted.
				switch(cChar)
				{
					case 'T' :
					case 'L' :
					case 'P' :
					case 'V' :
					case 'Y' :
					case 'J' :
					case 'B' :
					case 'R' :
					case 'D' :
					case 'N' :
					case 'F' :
					case 'K' :
					case 'S' :
						base.OnKeyPress (e);
						break;
					default :
					{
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
						break;
					}
				}
			}
		}

		/// <summary>
		/// Selects all on entry so typing replaces the old code; Enter handlers are raised.
		/// </summary>
		protected override void OnEnter(System.EventArgs e)
		{
			this.SelectAll (); 
			base.OnEnter (e);
		}

		protected override void OnLeave(System.EventArgs e)
		{
			// An empty box is accepted silently and base.OnLeave is called for it.
			if (this.Text == "")
				base.OnLeave (e);
			// A non-empty code is checked untrimmed here, unlike in the Text setter. On failure
			// focus returns and base.OnLeave is skipped, so Leave subscribers are not raised.
			if (this.Text != "")
			{
				StringValidation SV = new StringValidation(this);
				if (m_iYear < 2005)
				{
					if (!SV.IsTaxCode2004(this.Text))
					{
						this.Focus();
						ErrorMessage.SetError(this,sERRORMSG);
					}
					else
					{
						ErrorMessage.SetError(this,"");
						base.OnLeave (e);
					}
				}
				else
				{
					if (!SV.IsTaxCode(this.Text))
					{
						this.Focus();
						ErrorMessage.SetError(this,sERRORMSG);
					}
					else
					{
						ErrorMessage.SetError(this,"");
						base.OnLeave (e);
					}
				}
			}
		}

	}
}
