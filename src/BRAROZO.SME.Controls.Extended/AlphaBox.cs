/*
 * A text box restricted to ASCII letters, space and a few control keys. The text is checked with
 * StringValidation.IsAlpha on assignment and on leaving. Enter optionally moves on to the next
 * control, depending on MoveToNext. A failed check shows an ErrorProvider icon, and on leave it
 * keeps focus in the box.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended 
{
	/// <summary>
	/// Summary description for AlphaBox.
	/// </summary>
	public class AlphaBox : TextBox 
	{
		private const string sERRORMSG = "Invalid letter - must be a letter (a-z or A-Z)";
		private ErrorProvider ErrorMessage;

    
		
		private System.ComponentModel.Container components = null;
		/// <summary>
		/// Defaults to true, so Enter advances focus unless a form turns this off.
		/// </summary>
		private bool bMoveToNext = true;

		public AlphaBox()   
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
				if (svGeneral.IsAlpha(value))
				{
					ErrorMessage.SetError(this, "");
					base.Text = value;
				} 
				else
				{
					ErrorMessage.SetError(this, sERRORMSG);
					base.Text = value;
					// Invalid text is still stored, and focus moves here even when the assignment
					// comes from code.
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
					// Handled is set whether or not focus moves, so the return character never
					// enters the text.
					e.Handled = true;
				}
				else
				{
				StringValidation svGeneral = new StringValidation(this);
				// Only A-Z and a-z pass. For example, 'é' and '3' are both refused and raise the
				// icon.
				if ((e.KeyChar >= 'A') && (e.KeyChar <= 'Z') ||
					(e.KeyChar >= 'a') && (e.KeyChar <= 'z'))
						base.OnKeyPress(e);
				else
				{
					e.Handled = true;
					ErrorMessage.SetError(this, sERRORMSG);
				}
			}
		}

		protected override void OnEnter(System.EventArgs e)
		{
			// Selecting all text on entry makes the first typed key replace the whole value.
			base.SelectAll();
			base.OnEnter(e);
		}
		
		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation svGeneral = new StringValidation(this);
			// Empty text gets no bypass; IsAlpha alone decides whether the box can be left.
			if (!svGeneral.IsAlpha(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this, sERRORMSG);
			}
			else
			{
				ErrorMessage.SetError(this, "");
				// base.OnLeave, and so the Leave event, runs only once the check passes.
				base.OnLeave(e);
			}
		}
	}
}
