/*
 * A TextBox that accepts only digits as they are typed and rewrites its text through
 * StringValidation.FormatAsNumber when focus leaves or Text is set. OnKeyPress filters each
 * character and shows ErrorString on the ErrorProvider for a rejected key. The icon clears on the
 * next key or on leave. The Text setter falls back to NullText for empty or non-numeric input, and
 * LeadingZeros is passed into both FormatAsNumber calls.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	//--Description  : NumberBox Control

	public class NumberBox : TextBox
	{
		#region Private Variables
        private ErrorProvider ErrorMessage;
        private System.ComponentModel.Container components = null;
        private int nLeadingZeros = 0;
        private string sERRORMSG = "Invalid number - must be numbers (1-9)";
        /// <summary>
        /// Text the setter leaves in place when the value is null, empty or fails IsNumeric.
        /// </summary>
        private string sNullText = "0";
        #endregion


		#region Constuctor

		public NumberBox()
		{
			InitializeComponent();
			// Assigns base.Text directly, so the initial "0" skips the override setter and does
			// not follow NullText.
			base.Text = "0";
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

        [Category("Appearance"), Browsable(true), Description("The text contain in the control 2")]
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {

                // NullText is written first and replaced only when the value passes IsNumeric, so
                // setting "abc" leaves NullText ("0" by default) in the box.
                base.Text = sNullText;

                if (value != null && value != "")
                {
                    StringValidation v = new StringValidation(this);

                    if (v.IsNumeric(value))
                        base.Text = v.FormatAsNumber(value, 0, nLeadingZeros, 0);
                }
            }
        }
      
       
        [Category("Appearance"), Browsable(true), Description("How many leading zeros are allowed")]
        public int LeadingZeros
        {
            get
            {
                return nLeadingZeros;
            }
            set
            {
                nLeadingZeros = value;
            }				
        }


        [Category("Appearance"), Browsable(true), Description("String for null text")]
        public string NullText
        {
            get
            {
                return sNullText;
            }
            set
            {
                sNullText = value;
            }
        }

        [Category("Appearance"), Browsable(true), Description("Error message to be displayed")]
        public string ErrorString
        {
            get
            {
                return sERRORMSG;
            }
            set
            {
                sERRORMSG = value;
            }
        }
 
   
        #endregion

        #region Protected Overidden Functions

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
			ErrorMessage.SetError(this,"");

			// Backspace, Ctrl+C, Ctrl+V and Ctrl+X characters go to the base handler so editing
			// and clipboard shortcuts keep working.
			char ASC_BACKSP = (char)8;
			char ASC_COPY = (char)3;
			char ASC_PASTE = (char)22;
			char ASC_CUT = (char)24;

			if (e.KeyChar == ASC_BACKSP || e.KeyChar == ASC_COPY || e.KeyChar == ASC_PASTE || e.KeyChar == ASC_CUT)
			{
                base.OnKeyPress(e);
            }
			else if (e.KeyChar == 13)
			{
                // Enter moves focus forward to the next control, wrapping round, and Handled keeps
                // the character out of the text.
                Parent.SelectNextControl(this, true, false, true, true);
				e.Handled = true;
			}
			else
			{
				try 
				{
					// A one-character string parses only for a digit 0-9; any other character
					// throws, and the catch block rejects it.
					int x = int.Parse(e.KeyChar.ToString());
                    base.OnKeyPress(e);
				} 
				catch 
				{
					e.Handled = true;		
					ErrorMessage.SetError(this,sERRORMSG);
				}
			}
        }

        protected override void OnLeave(EventArgs e)
        {
			StringValidation v = new StringValidation(this);
			// Text here is whatever the box holds, not passed through the setter, so
			// FormatAsNumber is the only step applied before base.Text is replaced.
			base.Text = v.FormatAsNumber(Text, 0, nLeadingZeros, 0);

			ErrorMessage.SetError(this,"");

            base.OnLeave(e);
        }
        #endregion		
	}
}
