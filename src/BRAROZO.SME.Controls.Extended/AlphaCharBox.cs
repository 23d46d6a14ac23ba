/*
 * A text box for letters plus '@', '.', ',', '-' and space. The text is checked with
 * StringValidation.IsAlphaChar both on assignment and on leaving. A failure shows an ErrorProvider
 * icon, and on leave it keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AlphaCharBox.
	/// </summary>
	public class AlphaCharBox : TextBox 
	{
		private const string sERRORMSG = "Invalid character - must be a letter (a-z or A-Z) or character (. , @ -)";
		/// <summary>
		/// This field is public, so the owning form can drive this box's error icon directly.
		/// </summary>
		public ErrorProvider ErrorMessage;
    
		
		private System.ComponentModel.Container components = null;
   
		public AlphaCharBox()   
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
				if (svGeneral.IsAlphaChar(value))
				{
					ErrorMessage.SetError(this, "");
					base.Text = value;
				}
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					// Invalid text is stored anyway, and focus is pulled here even when the
					// assignment comes from code.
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
					// Enter always advances here; this box has no MoveToNext switch.
					Parent.SelectNextControl(this, true, false, true, true);
					e.Handled = true;
				}
				else if ((e.KeyChar >= 'A') && (e.KeyChar <= 'Z') ||
					(e.KeyChar >= 'a') && (e.KeyChar <= 'z'))
						base.OnKeyPress(e);
					else
					{
						// Digits also reach this test and fail it. For example, 'a', '@' and ','
						// are accepted, while '7' and '#' are refused with the icon.
						if (e.KeyChar.ToString() == "@" ||
							e.KeyChar.ToString() == "." ||
							e.KeyChar.ToString() == "," ||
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
			// Select all on entry so typing replaces the current value.
			base.SelectAll();
			base.OnEnter(e);
		}

		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// An invalid value holds focus and skips base.OnLeave, so Leave handlers wait until
			// the text passes.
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
