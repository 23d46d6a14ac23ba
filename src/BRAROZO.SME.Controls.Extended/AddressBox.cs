/*
 * A text box for address text. Key presses allow letters, digits, space, '.' and '-'. Assigned
 * text is checked with StringValidation.IsAlphaNumericChar, and the text is checked with IsAddress
 * when focus leaves. A failed check shows the ErrorProvider icon, and on leave it also keeps focus
 * in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AddressBox.
	/// </summary>
	public class AddressBox : TextBox 
	{
		private const string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or number (1-9) or characters (.-)";
		/// <summary>
		/// This field is public, so the owning form can set or clear this box's error icon
		/// directly.
		/// </summary>
		public ErrorProvider ErrorMessage;
    
		
		private System.ComponentModel.Container components = null;
   
		public AddressBox()   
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
				// Assignment uses IsAlphaNumericChar while OnLeave uses IsAddress, so assigned
				// text and text being left are judged by different rules.
				if (svGeneral.IsAlphaNumericChar(value))
				{
					ErrorMessage.SetError(this, "");
					base.Text = value;
				}
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					// Focus is taken even when invalid text is assigned from code.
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
							// Digits parse here; any other character throws and falls through to
							// the '.' and '-' test below. For example, '5' passes, '-' passes and
							// '#' is rejected with the icon.
							int iIsNumber = int.Parse(e.KeyChar.ToString());
							base.OnKeyPress(e);
						}
						catch
						{
							if (e.KeyChar.ToString() == "." || e.KeyChar.ToString() == "-")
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
			// Selecting all text on entry means the first key typed replaces the whole value.
			base.SelectAll();
			base.OnEnter(e);
		}
		
		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// Empty text gets no exemption here; it goes to IsAddress like any other value.
			if (!svGeneral.IsAddress(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this, sERRORMSG);
			}
			else
			{
				ErrorMessage.SetError(this, "");
				// The Leave event is raised only on this successful path.
				base.OnLeave(e);
			}
		}
	}
}
