/*
 * A text box for letters plus '.', '-' and space, with an optional move to the next control on
 * Enter. StringValidation.IsAlphaChar checks the text when it is assigned and when focus leaves. A
 * failed check shows an ErrorProvider icon, and on leave it keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AlphaFullStop.
	/// </summary>
	public class AlphaFullStop : TextBox 
	{
		private const string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or character (.-)";
		/// <summary>
		/// This field is public, so the owning form can set or clear the icon itself.
		/// </summary>
		public ErrorProvider ErrorMessage;
		/// <summary>
		/// Defaults to true, so Enter advances focus unless a form disables it.
		/// </summary>
		private bool bMoveToNext = true;
    
		
		private System.ComponentModel.Container components = null;
   
		public AlphaFullStop()   
		{      
			InitializeComponent();
			base.Text = "";
		}
      
		protected override void Dispose( bool disposing )
		{
			if (disposing && components != null) 
				components.Dispose();
			
			base.Dispose( disposing );
		}
		
		private void InitializeComponent()
		{
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
		}
		[DescriptionAttribute("The text contain in the control 2")]
		[CategoryAttribute("Appearance"), BrowsableAttribute(true)]
		public override string Text
		{
			get { return base.Text; }
			set
			{
				StringValidation svGeneral = new StringValidation(this);
				// This is the same IsAlphaChar check the AlphaCharBox uses. Key presses here admit
				// a narrower set, '.' and '-' but not '@' or ',', so assigned text can hold
				// characters that typing cannot produce.
				if (svGeneral.IsAlphaChar(value))
				{
					ErrorMessage.SetError(this, "");
					base.Text = value;
				}
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					// Focus moves here even when invalid text is set from code.
					base.Focus();
				}
			}
		}
		[DescriptionAttribute("Does the select move to the next control on 'Enter'?")]
		[CategoryAttribute("Action"), BrowsableAttribute(true)]
		public bool MoveToNext
		{
			get { return bMoveToNext; }
			set { bMoveToNext = value; }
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
					if (bMoveToNext)
						Parent.SelectNextControl(this, true, false, true, true);
					// Handled is set in both cases, so the return character never reaches the
					// text.
					e.Handled = true;
				}
				else if ((e.KeyChar >= 'A') && (e.KeyChar <= 'Z') ||
					(e.KeyChar >= 'a') && (e.KeyChar <= 'z'))
						base.OnKeyPress(e);
					else
					{
						// For example, 'J', '.' and '-' pass, while '@', ',' and digits are
						// refused with the icon.
						if (e.KeyChar.ToString() == "." ||
							e.KeyChar.ToString() == "-")
								base.OnKeyPress (e);
						else
						{
							e.Handled = true;
							ErrorMessage.SetError(this, sERRORMSG);
						}
					}
			}

		protected override void OnEnter(System.EventArgs e)
		{
			// Selecting all on entry makes the first typed key replace the whole value.
			base.SelectAll();
			base.OnEnter(e);
		}
		
		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// Empty text is not exempt; IsAlphaChar decides whether the box may be left.
			if (!svGeneral.IsAlphaChar(this.Text))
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
