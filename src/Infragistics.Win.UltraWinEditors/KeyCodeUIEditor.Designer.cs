using Infragistics.Win.UltraWinEditors.UltraWinCalc;
using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.Drawing;
using System.Drawing.Design;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace Infragistics.Win.UltraWinEditors
{
	#region frmKeyCodeUIEditor
	internal class frmKeyCodeUIEditor : System.Windows.Forms.Form
	{
		#region Private Vars

		private System.Windows.Forms.Button	ok;
		private System.Windows.Forms.Button cancel;
		private System.Windows.Forms.ListBox listBox;
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage assignKey;
		private System.Windows.Forms.TabPage selectFromList;
		private System.Windows.Forms.TextBox txtAssignKey;
		private System.Windows.Forms.Label lblAssignKey;
		private System.Windows.Forms.Keys originalValue;
		private System.Windows.Forms.Keys newValue;
		private System.Windows.Forms.Label lblCurrentValue;
		
		private CalculatorButton calculatorButton = null;
		private bool commitValue = false;

		private System.ComponentModel.Container components = null;

		#endregion // Private Vars
	
		#region Constructors

        
        public frmKeyCodeUIEditor()
        {
            InitializeComponent();
            this.InitializeLocalizedStrings();
        }

        private void InitializeLocalizedStrings()
        {
            this.Text                       = Shared.SR.GetString("KeyCodeUITypeEditorDialogText");
            this.assignKey.Text	            = Shared.SR.GetString("KeyCodeUITypeEditorTabTextAssignKey");
            this.assignKey.ToolTipText      = Shared.SR.GetString("KeyCodeUITypeEditorTabToolTipAssignKey");
            this.selectFromList.Text        = Shared.SR.GetString("KeyCodeUITypeEditorTabTextList");
            this.selectFromList.ToolTipText = Shared.SR.GetString("KeyCodeUITypeEditorTabToolTipList");
            this.lblAssignKey.Text          = Shared.SR.GetString("KeyCodeUITypeEditorLabelAssignKey");
            this.ok.Text                    = Shared.SR.GetString("KeyCodeUITypeEditorOk");
            this.cancel.Text                = Shared.SR.GetString("KeyCodeUITypeEditorCancel");
        }

        public frmKeyCodeUIEditor(CalculatorButton calculatorButton, string propertyName)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            this.InitializeLocalizedStrings();

            if (null == calculatorButton)
                return;

            this.calculatorButton = calculatorButton;

            if( propertyName == "KeyCodeAlternate" )
				this.originalValue = this.calculatorButton.KeyCodeAlternate;
            else
				this.originalValue = this.calculatorButton.KeyCode;			
				
			this.newValue      = this.originalValue;
			
			this.ok.Enabled = false;
			this.StartPosition = FormStartPosition.CenterParent;
	
			this.lblCurrentValue.TextAlign = ContentAlignment.MiddleCenter;
			this.lblCurrentValue.Text = Shared.SR.GetString("LDR_KeyCodeUIEditor_CurrentValueLabel", this.originalValue.ToString());
		
			this.PopulateList();
		}

		#endregion // Constructors	
	
		#region Dispose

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
		}
		#endregion
	
		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.listBox = new System.Windows.Forms.ListBox();
			this.ok = new System.Windows.Forms.Button();
			this.cancel = new System.Windows.Forms.Button();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.assignKey = new System.Windows.Forms.TabPage();
			this.txtAssignKey = new System.Windows.Forms.TextBox();
			this.lblAssignKey = new System.Windows.Forms.Label();
			this.selectFromList = new System.Windows.Forms.TabPage();
			this.lblCurrentValue = new System.Windows.Forms.Label();
			this.tabControl1.SuspendLayout();
			this.assignKey.SuspendLayout();
			this.selectFromList.SuspendLayout();
			this.SuspendLayout();
			// 
			// listBox
			// 
			this.listBox.Dock = System.Windows.Forms.DockStyle.Fill;
			this.listBox.Name = "listBox";
			this.listBox.Size = new System.Drawing.Size(224, 160);
			this.listBox.TabIndex = 0;
			this.listBox.SelectedIndexChanged += new System.EventHandler(this.listBox_SelectedIndexChanged);
			// 
			// ok
			// 
			this.ok.Location = new System.Drawing.Point(40, 224);
			this.ok.Name = "ok";
			this.ok.TabIndex = 1;
			this.ok.Text = "Ok";
			this.ok.Click += new System.EventHandler(this.ok_Click);
			// 
			// cancel
			// 
			this.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cancel.Location = new System.Drawing.Point(120, 224);
			this.cancel.Name = "cancel";
			this.cancel.TabIndex = 2;
			this.cancel.Text = "Cancel";
			this.cancel.Click += new System.EventHandler(this.cancel_Click);
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                      this.assignKey,
                                                                                      this.selectFromList});
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(232, 192);
			this.tabControl1.TabIndex = 7;
			this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
			// 
			// assignKey
			// 
			this.assignKey.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                    this.txtAssignKey,
                                                                                    this.lblAssignKey});
			this.assignKey.Location = new System.Drawing.Point(4, 22);
			this.assignKey.Name = "assignKey";
			this.assignKey.Size = new System.Drawing.Size(224, 166);
			this.assignKey.TabIndex = 0;
			this.assignKey.Text = "Keyboard";
			this.assignKey.ToolTipText = "Assign a key using the keyboard";
			// 
			// txtAssignKey
			// 
			this.txtAssignKey.Location = new System.Drawing.Point(16, 40);
			this.txtAssignKey.Name = "txtAssignKey";
			this.txtAssignKey.Size = new System.Drawing.Size(144, 20);
			this.txtAssignKey.TabIndex = 6;
			this.txtAssignKey.Text = "";
			this.txtAssignKey.KeyDown += new System.Windows.Forms.KeyEventHandler(this.txtAssignKey_KeyDown);
			this.txtAssignKey.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtAssignKey_KeyPress);
			// 
			// lblAssignKey
			// 
			this.lblAssignKey.AutoSize = true;
			this.lblAssignKey.Location = new System.Drawing.Point(16, 16);
			this.lblAssignKey.Name = "lblAssignKey";
			this.lblAssignKey.Size = new System.Drawing.Size(69, 13);
			this.lblAssignKey.TabIndex = 7;
			this.lblAssignKey.Text = "Press Key(s)";
			// 
			// selectFromList
			// 
			this.selectFromList.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                                         this.listBox});
			this.selectFromList.Location = new System.Drawing.Point(4, 22);
			this.selectFromList.Name = "selectFromList";
			this.selectFromList.Size = new System.Drawing.Size(224, 166);
			this.selectFromList.TabIndex = 1;
			this.selectFromList.Text = "List";
			this.selectFromList.ToolTipText = "Assign a key by selecting from an entry in the list";
			// 
			// lblCurrentValue
			// 
			this.lblCurrentValue.Location = new System.Drawing.Point(8, 200);
			this.lblCurrentValue.Name = "lblCurrentValue";
			this.lblCurrentValue.Size = new System.Drawing.Size(216, 16);
			this.lblCurrentValue.TabIndex = 8;
			// 
			// frmKeyCodeUIEditor
			// 
			this.AcceptButton = this.ok;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.cancel;
			this.ClientSize = new System.Drawing.Size(234, 256);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.lblCurrentValue,
                                                                          this.tabControl1,
                                                                          this.cancel,
                                                                          this.ok});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "frmKeyCodeUIEditor";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "KeyCode assignment editor";
			this.Load += new System.EventHandler(this.frmKeyCodeUIEditor_Load);
			this.Activated += new System.EventHandler(this.frmKeyCodeUIEditor_Activated);
			this.tabControl1.ResumeLayout(false);
			this.assignKey.ResumeLayout(false);
			this.selectFromList.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion
		
		#region Private Functions

		private void PopulateList()
		{
			this.listBox.Items.Clear();

			System.Array valuesArray = System.Enum.GetValues( typeof(System.Windows.Forms.Keys) );
			string[] displayStringArray = System.Enum.GetNames( typeof(System.Windows.Forms.Keys) );

			System.Diagnostics.Debug.Assert(valuesArray.GetLength(0) == displayStringArray.GetLength(0));

			for (int i = 0; i < valuesArray.GetLength(0); i++) 
			{
				KeyCodeObject keyCodeObject = new KeyCodeObject((System.Windows.Forms.Keys)valuesArray.GetValue(i), displayStringArray[i]);
				
				this.listBox.Items.Add(keyCodeObject);
			}			
		}
		#endregion
	
		#region Public Functions
		public System.Windows.Forms.Keys GetValue()
		{
			if(this.commitValue == true)
				return this.newValue;
			else
				return this.originalValue;
		}
		#endregion	
	
		#region Event Handlers

		private void ok_Click(object sender, System.EventArgs e)
		{
			this.commitValue = true;
			this.Close();
		}

		private void cancel_Click(object sender, System.EventArgs e)
		{
			this.commitValue = false;
			this.Close();
		}

		private void listBox_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			KeyCodeObject keyCodeObject = this.listBox.SelectedItem as KeyCodeObject;
	        
			if (null != keyCodeObject)
			{		
				this.newValue = keyCodeObject.KeyValue;
				this.ok.Enabled = true;
			}
		}

		private void txtAssignKey_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			e.Handled = true;

			this.ok.Enabled = false;
			this.commitValue = false;

			this.newValue = this.originalValue;

			if (e.KeyData == Keys.Back)
			{
                this.txtAssignKey.Text = string.Empty;
				return;
			}
			
			string keyString = string.Empty;

			Keys modifierKeys = e.KeyData & ~e.Modifiers;

			switch (modifierKeys)
			{	
				case Keys.None:
					break;
				case Keys.ControlKey:
					break;
				case Keys.ShiftKey:
					break;
				default:
					
					keyString = string.Empty;

					if ( (e.KeyData & Keys.Control) == Keys.Control)
						keyString += "Ctrl+";

					if ((e.KeyData & Keys.Shift) == Keys.Shift)
						keyString += "Shift+";

					if ((e.KeyData & Keys.Alt) == Keys.Alt)
						keyString += "Alt+";

					keyString += modifierKeys.ToString();
					break;					
			}

			if (keyString.Length > 0)
			{	
				this.txtAssignKey.Text = keyString;
				this.txtAssignKey.SelectionLength = 0;
				this.txtAssignKey.SelectionStart = this.txtAssignKey.Text.Length;

				this.ok.Enabled = true;
				this.newValue = e.KeyData;
			}
		}

		private void txtAssignKey_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			e.Handled = true;
		}

		
		private void frmKeyCodeUIEditor_Load(object sender, System.EventArgs e)
		{
		}

		private void tabControl1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			if (this.tabControl1.SelectedIndex == 0)
			{
				this.AcceptButton = null;
				this.CancelButton = null;

				this.txtAssignKey.Focus();
			}
			else
			{
				this.AcceptButton = this.ok;
				this.CancelButton = this.cancel;

				this.listBox.Focus();
			}
		}

		private void frmKeyCodeUIEditor_Activated(object sender, System.EventArgs e)
		{
			this.AcceptButton = null;
			this.CancelButton = null;

			this.txtAssignKey.Focus();
		}

		#endregion // Event Handlers	
	
		#region KeyCodeObject
		internal class KeyCodeObject
		{
			internal KeyCodeObject(System.Windows.Forms.Keys keyValue, string displayString)
			{
				this.keyValue = keyValue;
				this.displayString = displayString;
			}

			internal string DisplayString
			{
				get
				{
					return this.displayString;
				}
			}

			internal System.Windows.Forms.Keys KeyValue
			{
				get
				{
					return this.keyValue;
				}
			}

			public override string ToString()
			{
				return this.displayString;
			}			
	
			private string displayString = string.Empty;
			private System.Windows.Forms.Keys keyValue = System.Windows.Forms.Keys.None;
		}
		#endregion
	}
	#endregion // frmKeyCodeUIEditor
	
	#region KeyCodeTypeConverter

	/// <summary>
	/// TypeConverter for key code values that supports conversion to InstanceDescriptor and string.
	/// </summary>
	public sealed class KeyCodeTypeConverter : TypeConverter
	{
		/// <summary>
		/// Method to return if it can convert to specified type.
		/// </summary>
		/// <param name="context">Context object.</param>
		/// <param name="destinationType">Destination type.</param>
		/// <returns>True if we can convert to the specified destination type.</returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			if (destinationType == typeof(InstanceDescriptor))
				return true;

			return base.CanConvertTo(context, destinationType);
		}
    
		/// <summary>
		/// Method that converts this object to another type.
		/// </summary>
		/// <returns>An object uised for running an instance constructor to remake this object.</returns>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
			if (null == destinationType)
				throw new ArgumentNullException(Shared.SR.GetString("LE_V2_Exception_0"));

			if (destinationType == typeof(InstanceDescriptor) && value is System.Windows.Forms.Keys)
			{
				Type type = typeof(System.Enum);

				Type[] paramTypes = new Type[] { typeof(Type), typeof(int) };
				MethodInfo ci = type.GetMethod("ToObject", paramTypes);
					
				if (ci != null)
				{
					object[] parameters = new object[] { typeof(System.Windows.Forms.Keys), (int)(System.Windows.Forms.Keys)value };
					return new InstanceDescriptor(ci, parameters, true);
				}
			}
			
			// convert to a string
			if (destinationType == typeof(string))
				return value.ToString();
		
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
	#endregion // KeyCodeTypeConverter
	
	#region KeyCodeUIEditor	
	/// <summary>
	/// Implementation of the EditValue method.
	/// </summary>
	public class KeyCodeUIEditor : UITypeEditor
	{
		#region Private member vars
		// this member var holds a reference to the editor service
		IWindowsFormsEditorService edSvc = null;
		#endregion

		#region Constructors
		/// <summary>
		/// Default constructor.
		/// </summary>
		public KeyCodeUIEditor()
		{
		}
		#endregion	//Constructors
	
		#region GetEditStyle
		/// <summary>
		/// Returns the desired editor style.
		/// </summary>
		/// <param name="context">The type descriptor context.</param>
		/// <returns>The desired editor style.</returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) 
		{	
			return UITypeEditorEditStyle.Modal;
		}
		#endregion

		#region EditValue
		/// <summary>
		/// Edits the specified object's value using the editor style indicated by Infragistics.Win.UltraWinEditors.KeyCodeUIEditor.GetEditStyle.
		/// </summary>
		/// <param name="context">An System.ComponentModel.ITypeDescriptorContext that can be used to gain additional context information.</param>
		/// <param name="provider">An System.IServiceProvider that this editor can use to obtain services.</param>
		/// <param name="value">The object to edit.</param>
		/// <returns>The new value of the object. If the value of the object has not changed, this should return the same object it was passed.</returns>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

			CalculatorButton calculatorButton = context.Instance as CalculatorButton;

			if (null != calculatorButton)
			{
				frmKeyCodeUIEditor frm = new frmKeyCodeUIEditor(calculatorButton, context.PropertyDescriptor.Name);

				// Launch the dialog with the editable list.
				edSvc.ShowDialog( frm );

				value = frm.GetValue();

				return value;
			}
						
			return System.Windows.Forms.Keys.None;
		}
		#endregion // EditValue
	
		
	}
	#endregion // KeyCodeUIEditor
}
