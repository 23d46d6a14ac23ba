/*
 * A text box for letters, digits, space and '@', '.' and ','. The text is checked with
 * StringValidation.IsAlphaNumericChar both on assignment and on leaving. A failure shows an
 * ErrorProvider icon, and on leave it keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AlphaNumericCharBox.
	/// </summary>
	public class AlphaNumericCharBox : TextBox 
	{
		private const string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or number (1-9) or character (. , @)";
		/// <summary>
		/// This field is public, so the owning form can set or clear this box's icon directly.
		/// </summary>
		public ErrorProvider ErrorMessage;
    
		
		private System.ComponentModel.Container components = null;
   
		public AlphaNumericCharBox()   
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
				if (svGeneral.IsAlphaNumericChar(value))
				{
					ErrorMessage.SetError(this, "");
					base.Text = value;
				} 
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					// Invalid text is stored as given, and focus is taken even on assignment from
					// code.
					base.Focus();
				}
			}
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
					// Enter always moves to the next control and is not inserted.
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
							// Digits parse and pass; anything else that throws gets one more
							// chance at the '@', '.', ',' test. For example, typing "x1@" is
							// accepted key by key, while '-' is refused with the icon.
							int iIsNumber = int.Parse(e.KeyChar.ToString());
							base.OnKeyPress(e);
						}
						catch
						{
							if (e.KeyChar.ToString() == "@" || 
								e.KeyChar.ToString() == "." ||
								e.KeyChar.ToString() == ",")
									base.OnKeyPress (e);
							else
							{
								e.Handled = true;
								ErrorMessage.SetError(this, sERRORMSG);
							}
						}
					}
			}

		protected override void OnEnter(System.EventArgs e)
		{
			// Select everything on entry so the first key typed replaces it.
			base.SelectAll();
			base.OnEnter(e);
		}
		
		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// Empty text is not exempt; IsAlphaNumericChar decides whether focus may leave.
			if (!svGeneral.IsAlphaNumericChar(this.Text))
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
