/*
 * A text box for a work number that takes digits and '-' as keys and normalises assigned text. An
 * empty or non-numeric value becomes NullText, and a numeric one is reformatted by
 * StringValidation.FormatAsNumber using LeadingZeros. On leaving, the text must pass IsWorkNumber,
 * or focus is returned with the error shown.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;


namespace BRAROZO.SME.Controls.Extended
{
    /// <summary>
    /// Summary description for WorkNumberBox.
    /// </summary>
    public class WorkNumberBox : System.Windows.Forms.TextBox
	{
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		/// <summary>
		/// Passed to FormatAsNumber on each Text assignment, so changing it does not reformat the
		/// current text.
		/// </summary>
		private int nLeadingZeros = 0;
		private string sERRORMSG = "Invalid number - must be numbers (1-9) or character (-)";
		/// <summary>
		/// Fallback for empty or non-numeric assignments. The constructor writes its own "0", so a
		/// changed NullText only shows after the next Text assignment.
		/// </summary>
		private string sNullText = "0";
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		public WorkNumberBox()
		{
			InitializeComponent();
			base.Text = "0";
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			this.ErrorMessage = new System.Windows.Forms.ErrorProvider();
			this.ErrorMessage.DataMember = null;
		}
		#endregion

		[Category("Appearance"), 
		Description("The text contain in the control 2"), 
		Browsable(true)]
		public override string Text {
			get {
				return base.Text;
			}

			set {
				// The setter resets to the null text first, so a value that is not numeric leaves
				// that text, with no error shown, rather than the old or rejected text.
				base.Text = sNullText; 
				if (value!=null && value!="")
				{
					StringValidation SV = new StringValidation(this);
					if (SV.IsNumeric(value))
					{
						// The setter judges input with IsNumeric, while OnLeave uses IsWorkNumber,
						// so assigned text and typed text pass through different checks.
						base.Text = SV.FormatAsNumber(value,0,nLeadingZeros,0);
					}
				}
			}
		}

		[Category("Appearance"), 
		Description("How many leading zeros are allowed"), 
		Browsable(true)]
		public int LeadingZeros {
			get { return nLeadingZeros; }
			set { nLeadingZeros = value; }
		}

		[Category("Appearance"), 
		Description("String for null text"), 
		Browsable(true)]
		public string NullText {
			get { return sNullText; }
			set { sNullText = value; }
		}
		
		[Browsable(true), Category("Appearance"), Description("Error message to be displayed")]
		public string ErrorString {
			get {
				return sERRORMSG;
			}

			set {
				sERRORMSG = value;
			}
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			// '-' is accepted at any position and any number of times, and the full pattern is
			// left to IsWorkNumber on Leave.
			if (e.KeyChar==(char)8 || e.KeyChar==(char)3 || e.KeyChar==(char)22 || e.KeyChar==(char)24 || e.KeyChar=='-')
			{
				base.OnKeyPress (e);
				return;
			}
		
			if (e.KeyChar == (char)13) //return
			{ //from MoveToNextControl
				this.Parent.SelectNextControl(this, true, false, true, true);
				e.Handled=true;
				return;
			}

			try
			{
				int iTemp = int.Parse(e.KeyChar.ToString());
				base.OnKeyPress (e);
			}
			catch 
			{
				e.Handled = true;
				ErrorMessage.SetError(this,sERRORMSG);
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{
			StringValidation SV = new StringValidation(this);
			// On failure focus returns and base.OnLeave is skipped, so Leave subscribers are not
			// raised.
			if (!SV.IsWorkNumber(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this,sERRORMSG);
			}
			else 
			{
				ErrorMessage.SetError(this, "");
				base.OnLeave (e);
			}
		}

	}
}
