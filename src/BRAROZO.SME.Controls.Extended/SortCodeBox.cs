/*
 * A TextBox for a sort code, capped at 8 characters, that accepts digits and "-" as typed. It
 * checks and reformats its text with StringValidation.IsSortCode and FormatSortCode. The Text
 * setter and OnLeave both apply that check. Valid text is replaced by the FormatSortCode result,
 * while invalid text keeps the error icon and takes focus back. Leaving with invalid text skips
 * base.OnLeave, so Leave handlers do not run for it.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	//--Description  : SortCodeBox Control
	
	public class SortCodeBox : TextBox
	{
		#region Private Variables
        private ErrorProvider ErrorMessage;
        private System.ComponentModel.Container components = null;
        private const string sERRORMSG = "Invalid sort code - must be numbers (0-9) or character (-)";
        #endregion

        #region Constructor

        public SortCodeBox()
        {
            InitializeComponent();
            base.Text = "";
            base.MaxLength = 8;
        }
        #endregion


        #region Component Designer generated code

        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
            this.ErrorMessage.DataMember = null;
  
        }
        #endregion

        #region Public Properties

         //--Overides the max length property in the base class to this can not be changed
        public override int MaxLength
        {
            get
            {
                return base.MaxLength;
            }
            set
            {
                // Any value assigned is dropped and the limit is put back to 8.
                base.MaxLength = 8;
            }
        }

        [Category("Appearance"), Browsable(true), Description("The formatted Sort code")]
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                // Valid input is stored as FormatSortCode of the trimmed value, and invalid input
                // is stored as given with the error set. Null and empty are stored directly.
                if (value != "" && value != null)
                {
                    StringValidation v = new StringValidation(this);

                    if (v.IsSortCode(value.Trim()) == true)
                    {
                        base.Text = v.FormatSortCode(value.Trim());
                        ErrorMessage.SetError(this, "");
                    }
                    else
                    {
                        ErrorMessage.SetError(this, sERRORMSG);
                        base.Text = value;
                        base.Focus();
                    }
                }
                else
                    base.Text = value;
            }
        }

        #endregion


        #region Protected Overidden Functions

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
			ErrorMessage.SetError(this,"");

			char ASC_BACKSP = (char)8;
			char ASC_COPY = (char)3;
			char ASC_PASTE = (char)22;
			char ASC_CUT = (char)24;
			char DASH = (char)45;
			char ESC = (char)27;

			// Backspace, Escape and the Ctrl+C, Ctrl+V and Ctrl+X characters pass to the base
			// handler.
			if (e.KeyChar == ASC_BACKSP || e.KeyChar == ASC_COPY || e.KeyChar == ASC_PASTE || e.KeyChar == ASC_CUT || e.KeyChar == ESC)
			{
                base.OnKeyPress(e);
			}
			else if (e.KeyChar == 13)
			{
                // Enter moves focus forward without typing a character.
                Parent.SelectNextControl(this, true, false, true, true);
				e.Handled = true;
			}
			else
			{
				try 
				{
					// Digits parse and pass; a "-" is caught and passed; anything else is rejected
					// with the error icon.
					int x = int.Parse(e.KeyChar.ToString());
                    base.OnKeyPress(e);
				} 
				catch 
				{
					if (e.KeyChar != DASH)
					{
						e.Handled = true;
						ErrorMessage.SetError(this,sERRORMSG);
					}
					else
						base.OnKeyPress(e);
				}
			}
        }

        protected override void OnLeave(EventArgs e)
        {
			if (Text != "")
			{
				StringValidation v = new StringValidation(this);

				if(v.IsSortCode(Text) == false)
				{
					Focus();
					ErrorMessage.SetError(this,sERRORMSG);
				}
				else
				{
                    // Assigning through the Text override runs IsSortCode and FormatSortCode
                    // again, this time on the already formatted string.
                    this.Text = v.FormatSortCode(Text);

                    ErrorMessage.SetError(this, "");
                    base.OnLeave(e);
				}
			}
			else
                base.OnLeave(e);
        }
        #endregion
	}
}
