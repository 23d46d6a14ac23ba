using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// Summary description for eMailBox.
	/// </summary>
	public class eMailBox : System.Windows.Forms.TextBox
	{
		private const string sERRORMSG = "Invalid email address - must be a of email format (eg: someone@something.com)";				
		private System.Windows.Forms.ErrorProvider ErrorMessage;
		
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		// error event
		public delegate void ErrorHandler(object sender, bool errOccurred);
		private ErrorHandler errorEvent;							

		public eMailBox()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
			return;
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
			// 
			// ErrorMessage
			// 
			this.ErrorMessage.DataMember = null;
		}
		#endregion

		/// <summary>
		/// The text contain in the control
		/// </summary>
		[Browsable(true),Category("Appearance"),Description("The text contain in the control")]
		public override string Text 
		{
			get 
			{
				return base.Text;
			}
			set
			{
				StringValidation o = new StringValidation( this );
				if (o.IsEmail(value))
				{
					base.Text = value;				
				}
				else
				{
					base.Text = value;
				}
			}
		}

		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			ErrorMessage.SetError(this, "");
			// ErrorEvent is raised with false on every keypress, so subscribers see the error
			// cleared before the key is judged.
			OnError(false);
			if(e.KeyChar==(char)8)
			{
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(3))  // copy
			{
				base.OnKeyPress(e);
			}
			else if (e.KeyChar==(char)(22))  // paste
			{
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)(24))   // cut
			{
				base.OnKeyPress(e);		
			}
			else if (e.KeyChar==(char)13)
			{
				Parent.SelectNextControl (this, true, false, true, true);
				e.Handled=true;
			}
			else if (e.KeyChar>='A' && e.KeyChar<='Z' || e.KeyChar>='a' && e.KeyChar<='z')
			{
				base.OnKeyPress(e);
			}
			else
			{
				try
				{
					int i=int.Parse(e.KeyChar.ToString());
					//Call default OnKeyPress...
					base.OnKeyPress(e);
				}
				catch
				{
					// if there is not already an @ entered default OnKeyPress if 
					// this entry is an @.
					if(this.Text.IndexOf("@", 0, this.Text.Length) == -1 && e.KeyChar != '.' && e.KeyChar != '-' && e.KeyChar != '_')
						if (e.KeyChar.ToString() == "@")
					base.OnKeyPress(e);
					else				
					{
						// A rejected key selects the whole text, keeps focus and raises ErrorEvent
						// with true.
						e.Handled=true;
						ErrorMessage.SetError(this,sERRORMSG);
						this.SelectAll();
						this.Focus();
						OnError(true);
					}
					
					// otherwise allow the separators . - _
					else
						if (e.KeyChar.ToString() == "." || e.KeyChar.ToString()=="-" || e.KeyChar.ToString()=="_")
							base.OnKeyPress(e);
					else				
					{
						e.Handled=true;
						ErrorMessage.SetError(this,sERRORMSG);
						this.SelectAll();
						this.Focus();
						OnError(true);

					}	
				}
			}
		}

		protected override void OnLeave(System.EventArgs e)
		{		
			StringValidation o = new StringValidation( this );
			// An address that fails IsEmail keeps focus and skips base.OnLeave, so Leave handlers
			// run only for a valid address.
			if (!o.IsEmail(this.Text))
			{
				this.Focus();
				ErrorMessage.SetError(this,sERRORMSG);
				this.SelectAll();
				this.Focus();
				OnError(true);
			}
			else
			{
				ErrorMessage.SetError(this,"");
				OnError(false);
				base.OnLeave (e);
			}
		}

		// error event - add and remove
		public event ErrorHandler ErrorEvent
		{
			add 
			{
				errorEvent = (ErrorHandler)Delegate.Combine(errorEvent, value);
			}
			remove
			{					
				// Removing the last handler leaves errorEvent null, which OnError checks before
				// raising.
				errorEvent = (ErrorHandler)Delegate.Remove(errorEvent, value);
			}
		}
		
		// error event function
		protected virtual void OnError(bool errOccurred)
		{
			if (errorEvent!= null)
			{
				// raise event
				errorEvent(this, errOccurred);
			}
		}
		protected override void OnEnter(System.EventArgs e)
		{
			base.OnEnter(e);
		}
	}
}
