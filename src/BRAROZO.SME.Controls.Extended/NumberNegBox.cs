/*
 * A TextBox for signed numbers that accepts digits as typed, a "." only while the text has none,
 * and a "-". A rejected key sets the ErrorProvider icon to ErrorString, and the icon clears on the
 * next key and on leave. Leaving the control and setting Text both route the value through
 * StringValidation. NullText is the fallback, and LeadingZeros is passed to FormatAsNumber.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	//--Description  : NumberNegBox Control

	public class NumberNegBox : TextBox
	{
		#region Private Variables
        private ErrorProvider ErrorMessage;
        private System.ComponentModel.Container components = null;
        private int nLeadingZeros = 0;
        private string sERRORMSG = "Invalid number - must be numbers (1-9)";
        private string sNullText = "0";

	    #endregion

	    #region Constuctor

	    public NumberNegBox()
		{
			InitializeComponent();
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

                // Starts from NullText and overwrites it with the formatted value only when
                // IsNumeric accepts the input, so null, empty or rejected values leave NullText.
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

			// Backspace, Ctrl+C, Ctrl+V and Ctrl+X characters go straight to the base handler.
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
                // Enter moves focus to the next control and is marked handled so it does not land
                // in the text.
                Parent.SelectNextControl(this, true, false, true, true);
				e.Handled = true;
			}
			else
			{
				try 
				{
					// Digits parse and pass; every other character throws and is sorted out in the
					// catch block.
					int x = int.Parse(e.KeyChar.ToString());
                    base.OnKeyPress(e);
				} 
				catch
				{ 
					// Checks the text as it stands before this key: with "12" a "." or "-" passes,
					// while with "12.5" a second "." is rejected.
					if (Text.IndexOf(".", 0, Text.Length) == -1)
					{
						if ((e.KeyChar.ToString() == ".") || (e.KeyChar.ToString() == "-"))
                            base.OnKeyPress(e);
						else
						{
							e.Handled = true;
					        ErrorMessage.SetError(this,sERRORMSG);
						}
					}
					else
					{
						// A "-" here neither sets Handled nor calls base.OnKeyPress, so the
						// TextBox still inserts it but KeyPress subscribers are not raised for it.
						if (e.KeyChar.ToString() != "-")
						{
							e.Handled = true;		
						    ErrorMessage.SetError(this,sERRORMSG);
						}
					}
				}
			}
        }

        protected override void OnLeave(EventArgs e)
        {
			StringValidation v = new StringValidation(this);
			// Rewrites the current text with FormatAsNumber on every leave, then clears any error
			// left from typing.
			base.Text = v.FormatAsNumber(Text, 0, nLeadingZeros, 0);

			ErrorMessage.SetError(this,"");
            base.OnLeave(e);
        }
        #endregion
	}
}
