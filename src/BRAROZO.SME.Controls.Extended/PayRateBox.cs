/*
 * A TextBox for a decimal amount whose typing allows digits, backspace and a single ".". When Text
 * is set and on leave, the value is formatted through StringValidation.FormatAsNumber with
 * DecimalPlaces. Rejected keys show a fixed message through the ErrorProvider, cleared on the next
 * key or on leave. The Text setter checks input with IsDecimal, and OnLeave assigns through that
 * setter so the formatted text is checked again.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	//--Description  : PayRateBox Control

	public class PayRateBox : TextBox
	{
		#region Private Variables
        private ErrorProvider ErrorMessage;
        private System.ComponentModel.Container components = null;
        /// <summary>
        /// The default of 3 matches the "0.000" text set by the constructor and by the setter
        /// fallback.
        /// </summary>
        private int nDecimalPlaces = 3;
        private const string sERRORMSG = "Invalid decimal value - must be a decimal number (eg: 1.23)";
        #endregion 


        #region ComponentDesignerGeneratedCode

        protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
            base.Dispose(disposing);
        }

		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
            this.ErrorMessage.DataMember = null;

        }

        #endregion


        #region Constuctor
        public PayRateBox()
		{
			InitializeComponent();
			base.Text = "0.000";
		}

        #endregion 


        #region Public Properties

        [Category("Appearance"), Browsable(true), Description("Format Extensions replaces Format gets sets display Formats")]
        public int DecimalPlaces
        {
            get
            {
                return nDecimalPlaces;
            }
            set
            {
                nDecimalPlaces = value;
            }
        }

        [Category("Appearance"), Browsable(true), Description("The text contain in the control 2")]
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {

                // null and values failing IsDecimal become "0.000"; an empty string changes
                // nothing and the current text stays.
                if (value != null)
                {
                    if (value != "")
                    {
                        StringValidation v = new StringValidation(this);

                        if (v.IsDecimal(value))
                            base.Text = v.FormatAsNumber(value, nDecimalPlaces, 0, 0);
                        else
                            base.Text = "0.000";
                    }
                }
                else
                    base.Text = "0.000";
            }
        }

 
        #endregion


        #region Protected Overidden Functions

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
			ErrorMessage.SetError(this,"");

			// Only backspace is let through among control characters; others reach the parse and
			// end up rejected.
			char ASC_BACKSP =(char)8;

			if (e.KeyChar == ASC_BACKSP)
			{
                base.OnKeyPress(e);
			}
			else if (e.KeyChar == 13)
			{
                Parent.SelectNextControl(this, true, false, true, true);
				e.Handled = true;
			}
			else
			{
				try 
				{
					int x = int.Parse(e.KeyChar.ToString());
                    base.OnKeyPress(e);
				} 
				catch
				{
					// A decimal point is allowed only while the current text has none, so "1.2"
					// refuses another "."; any non-digit other than "." is rejected.
					if(Text.IndexOf(".",0,Text.Length) == -1)
					{
						if (e.KeyChar.ToString() == "." )
                            base.OnKeyPress(e);
						else
						{
							e.Handled = true;		
					        ErrorMessage.SetError(this,sERRORMSG);
						}
					}
					else
					{
						e.Handled = true;		
						ErrorMessage.SetError(this,sERRORMSG);
					}
				}
			}
        }

        protected override void OnLeave(EventArgs e)
        {
			StringValidation v = new StringValidation(this);

			// Assigns through the Text override rather than base.Text, so the formatted string
			// runs through IsDecimal and FormatAsNumber again.
			Text = v.FormatAsNumber(Text, nDecimalPlaces, 0, 0);
			ErrorMessage.SetError(this,"");

            base.OnLeave(e);
        }
        #endregion
	}
}
