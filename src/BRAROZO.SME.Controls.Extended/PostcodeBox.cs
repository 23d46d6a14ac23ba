/*
 * A TextBox for postcodes, limited to 8 characters, that checks its text with
 * StringValidation.IsPostCode. Typing lets through letters, digits, space and editing keys. Other
 * characters are refused with the error icon, all text selected and focus kept. Invalid text given
 * to the Text setter or present on leave keeps the error shown and pulls focus back to the
 * control.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	//--Description  : PostcodeBox Control
	
	public class PostcodeBox : TextBox
	{
		#region Private Variables
        private ErrorProvider ErrorMessage;
        private string ERROR_MESSAGE = "Invalid post code - must be in the format AN NAA, ANN NAA, AAN NAA, AANN NAA, ANA NAA, AANA NAA";
        #endregion 


        #region Constuctor
        public PostcodeBox()
		{
			InitializeComponent();
			base.Text = "";
			base.MaxLength = 8;
		}
        #endregion 


        #region Component Designer generated code
        private void InitializeComponent()
		{
            this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
            this.ErrorMessage.DataMember = null;
         }
        #endregion


        #region Public Properties

        [Category("Appearance"), Browsable(true), Description("The formatted postcode")]
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {

                // Valid input is stored trimmed, while invalid input is stored as given, with the
                // error set and all text selected for correction. A null value matches neither
                // branch and leaves the text unchanged.
                if (value != "" && value != null)
                {
                    StringValidation v = new StringValidation(this);

                    if (v.IsPostCode(value.Trim()) == true)
                    {
                        base.Text = value.Trim();
                        ErrorMessage.SetError(this, "");
                    }
                    else
                    {
                        ErrorMessage.SetError(this, ERROR_MESSAGE);
                        base.Text = value;
                        base.SelectAll();
                        base.Focus();
                    }
                }
                else if (value == "")
                    base.Text = value;
            }
        }

        //--Overides the max lenth it can not be changed
        public override int MaxLength
        {
            get
            {
                return base.MaxLength;
            }
            set
            {
                // Whatever value is assigned, the limit is put back to 8.
                base.MaxLength = 8;
            }
        }


 
  
        #endregion


        #region Protected Overidden Functions

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
			ErrorMessage.SetError(this,"");

			char ASC_BACKSP = (char)8;
			char SPACE = (char)32;
			char ASC_COPY = (char)3;
			char ASC_PASTE = (char)22;
			char ASC_CUT = (char)24;
			char ESC = (char)27;

			// Space, Escape and the backspace, Ctrl+C, Ctrl+V and Ctrl+X characters pass to the
			// base handler.
			if (e.KeyChar == ASC_BACKSP || e.KeyChar == SPACE || e.KeyChar == ASC_COPY || e.KeyChar == ASC_PASTE ||e.KeyChar == ASC_CUT || e.KeyChar == ESC)
			{
                base.OnKeyPress(e);
			}
			else if (e.KeyChar == (char)13)
			{
                // Unlike the other boxes this passes true for tabStopOnly, so Enter skips controls
                // whose TabStop is false.
                Parent.SelectNextControl(this, true, true, true, true);
				e.Handled = true;
			}
			else
			{
                // Char.IsLetterOrDigit accepts any Unicode letter or digit in either case; the
                // postcode shape itself is checked only by IsPostCode.
                if (Char.IsLetterOrDigit(e.KeyChar))
					base.OnKeyPress(e);
				else
				{
					e.Handled = true;		
					ErrorMessage.SetError(this,ERROR_MESSAGE);
					SelectAll();
					Focus();
				}
			}
        }

        protected override void OnLeave(EventArgs e)
        {
			// Empty text leaves normally. For invalid text base.OnLeave is not called, so Leave
			// handlers do not run.
			if (Text != "")
			{
				StringValidation v = new StringValidation(this);

				// Text is checked untrimmed here, whereas the setter trims before calling
				// IsPostCode.
				if(v.IsPostCode(Text) == false)
				{
					ErrorMessage.SetError(this,ERROR_MESSAGE);
					SelectAll();
					Focus();
				}
				else
				{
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
