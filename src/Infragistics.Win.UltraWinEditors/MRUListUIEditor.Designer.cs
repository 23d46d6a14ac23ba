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
	#region frmMRUItemsUIEditor
	internal class frmMRUItemsUIEditor : System.Windows.Forms.Form
	{
		#region Private Vars
		private System.Windows.Forms.Button ok;
		private System.Windows.Forms.Button cancel;
		private System.Windows.Forms.CheckedListBox listBox;

		private Infragistics.Win.ValueList valueList	= null;
		private object[] mruList				= null;
		private bool commitList					= false;
		private int maxMRUItems					= -1;

		private System.ComponentModel.Container components = null;
		#endregion // Private Vars
			
		#region Constructors
		public frmMRUItemsUIEditor()
		{
			InitializeComponent();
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
		#endregion // Disposse
	
		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.listBox = new System.Windows.Forms.CheckedListBox();
			this.ok = new System.Windows.Forms.Button();
			this.cancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// listBox
			// 
			this.listBox.CheckOnClick = true;
			this.listBox.Dock = System.Windows.Forms.DockStyle.Top;
			this.listBox.Name = "listBox";
			this.listBox.Size = new System.Drawing.Size(278, 244);
			this.listBox.TabIndex = 0;
			this.listBox.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.listBox_ItemCheck);		
			// 
			// ok
			// 
			this.ok.Location = new System.Drawing.Point(60, 252);
			this.ok.Name = "ok";
			this.ok.TabIndex = 1;
			this.ok.Text = Shared.SR.GetString("MRUListItemEditorOKButton");
			this.ok.Click += new System.EventHandler(this.ok_Click);
			// 
			// cancel
			// 
			this.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cancel.Location = new System.Drawing.Point(140, 252);
			this.cancel.Name = "cancel";
			this.cancel.TabIndex = 2;
			this.cancel.Text = Shared.SR.GetString("MRUListItemEditorCancelButton");
			this.cancel.Click += new System.EventHandler(this.cancel_Click);
			// 
			// frmMRUItemsUIEditor
			// 
			this.AcceptButton = this.ok;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.cancel;
			this.ClientSize = new System.Drawing.Size(278, 278);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                          this.cancel,
                                                                          this.ok,
                                                                          this.listBox});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Name = "frmMRUItemsUIEditor";
			this.Text = Shared.SR.GetString("LDR_MRU_List_Editor_Title");		
			this.Load += new System.EventHandler(this.frmMRUItemsUIEditor_Load);
			this.ResumeLayout(false);
		}

		private void frmMRUItemsUIEditor_Load(object sender, System.EventArgs e)
		{
		}
		#endregion // Windows Form Designer generated code
	
		#region Public Functions
		public frmMRUItemsUIEditor(Infragistics.Win.ValueList valueList, object[] mruList, int maxMRUItems)
		{
			if ( null == valueList || valueList.ValueListItems.Count == 0)
				return;

			InitializeComponent();

			this.valueList = valueList;			
			this.mruList = mruList;
			this.maxMRUItems = maxMRUItems;

			this.ok.Enabled = false;
			this.StartPosition = FormStartPosition.CenterParent;
		
			this.PopulateList();
		}
		#endregion // Public Functions
	
		#region Private Functions
		private void PopulateList()
		{
			this.listBox.Items.Clear();
		
			foreach( ValueListItem item in this.valueList.ValueListItems )
			{
				bool itemInMRUList = this.IsItemInMRUList(item);

				this.listBox.Items.Add( item, itemInMRUList );
			}			
		}

		private bool IsItemInMRUList( Infragistics.Win.ValueListItem item )
		{
			if (null == this.mruList || 0 == this.mruList.Length)
				return false;

			foreach(object value in this.mruList)
			{
				System.IComparable value2 = value as System.IComparable;
				System.IComparable value3 = item.DataValue as System.IComparable;

				if (null != value2 && value2.Equals(value3))
					return true;
			}

			return false;
		}
		#endregion // Private Functions
	
		#region Public Properties
		public object[] GetMRUList()
		{
			if (this.commitList == false)
				return this.mruList;
			
			object[] mruList = new object[this.listBox.CheckedItems.Count];

			for (int i = 0; i < this.listBox.CheckedItems.Count; i++)
			{
				Infragistics.Win.ValueListItem item = this.listBox.CheckedItems[i] as Infragistics.Win.ValueListItem;

				if ( null != item)
					mruList[i] = item.DataValue;
			}

			return mruList;
		}
		#endregion // Public Properties

		#region Event Handlers

		private void ok_Click(object sender, System.EventArgs e)
		{
			this.commitList = true;
			this.Close();
		}

		private void cancel_Click(object sender, System.EventArgs e)
		{
			this.commitList = false;
			this.Close();
		}

		private void listBox_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
		{
			this.ok.Enabled = true;

			if ( this.listBox.CheckedItems.Count == this.maxMRUItems && e.CurrentValue != CheckState.Checked )
			{
				string message = Infragistics.Shared.SR.GetString("MRUListItemEditor_TooManyItems_MessageBoxText");
				string caption = Infragistics.Shared.SR.GetString("MRUListItemEditor_TooManyItems_MessageBoxCaption");

				System.Windows.Forms.MessageBox.Show(message, caption, MessageBoxButtons.OK);	

				e.NewValue = CheckState.Unchecked;			
			}
		}

		#endregion
	}
	#endregion // frmMRUItemsUIEditor

	#region MRUListTypeConverter

	/// <summary>
	/// TypeConverter for MRU lists that supports conversion to InstanceDescriptor and string.
	/// </summary>
	public sealed class MRUListTypeConverter : TypeConverter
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

			if (destinationType == typeof(InstanceDescriptor) && value is object[])
			{
				Type type = typeof(object[]);

				Type[] paramTypes = new Type[] { };
				ConstructorInfo ci = type.GetConstructor(paramTypes);
					
				if (ci != null)
				{
					object[] parameters = new object[] { };
					return new InstanceDescriptor(ci, parameters, false);
				}
			}
			
			// convert to a string
			if (destinationType == typeof(string))
			{
				object[] valueArray = value as object[];

				if ( null != valueArray && valueArray.Length > 0)
					return Shared.SR.GetString("LDR_MRUItemsUIEditor_CountEquals", valueArray.Length);
				else
					return Shared.SR.GetString("LDR_MRUItemsUIEditor_NoItems");
			}
		
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}
	#endregion // MRUListTypeConverter

	#region MRUListUIEditor	
	/// <summary>
	/// Implementation of the EditValue method.
	/// </summary>
	public class MRUListUIEditor : UITypeEditor
	{
		#region Private member vars
		// this member var holds a reference to the editor service
		private IWindowsFormsEditorService edSvc = null;
		#endregion // Private member vars

		#region Constructors
		/// <summary>
		/// Default constructor.
		/// </summary>
		public MRUListUIEditor()
		{
		}
		#endregion //Constructors

		#region GetEditStyle
		/// <summary>
		/// Reveal that this editor uses a modal dialog.
		/// </summary>
		/// <param name="context">Context object (out).</param>
		/// <returns>The edit style to use - Modal dialog.</returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) 
		{	
			return UITypeEditorEditStyle.Modal;
		}
		#endregion // GetEditStyle
		
		#region EditValue

		/// <summary>
		/// Virtual function that handles actually starting the editor.
		/// </summary>
		/// <param name="context">Context object.</param>
		/// <param name="provider">Service provider object.</param>
		/// <param name="value">Current value.</param>
		/// <returns>A new value.</returns>
		public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
		{
			edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

			UltraComboEditor combo = context.Instance as UltraComboEditor;

			if ( null == combo)
				return null;
		
			if ( combo.Items.Count == 0 )
			{
				throw new System.InvalidOperationException( Shared.SR.GetString("LE_InvalidOperationException_16") );
			}		 

			frmMRUItemsUIEditor frm = new frmMRUItemsUIEditor( combo.ValueList, combo.MRUList, combo.MaxMRUItems );

			// Launch the dialog with the editable list.
			edSvc.ShowDialog( frm );

			value = frm.GetMRUList();

			return value;
		}
		#endregion // EditValue	
	}
	#endregion // MRUListUIEditor
}
