namespace Infragistics.Win.UltraWinEditors
{
	using System;
	using System.Drawing;
	using System.Collections;
	using System.ComponentModel;
    using System.ComponentModel.Design;
	using System.ComponentModel.Design.Serialization;
	using System.Drawing.Design;
	using System.Windows.Forms;
    using System.Windows.Forms.Design;
	using Infragistics.Shared;
	using System.Resources;
	using System.Reflection;
	using System.Text;
    using System.Globalization;

	#region FormatProviderPropertyEditor Class

	/// <summary>	
	/// Represents a FormatProvider property editor form.
	/// </summary>
	/// <remarks>
	/// <p class="body">
	/// This form loads a list of CultureInfos to allow the developer to explicitly choose IFormatProviders.
	/// </p>
	/// </remarks>
	public class FormatProviderPropertyEditor : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ListView cultureInfoView;
		private System.Windows.Forms.Splitter splitter1;
		private System.Windows.Forms.Panel panel1;
		private System.Windows.Forms.Button cancelButton;
		private System.Windows.Forms.Button okButton;

		/// <summary>
		/// Parallel to the list view rows: entry n is the provider for row n, which okButton_Click
		/// relies on.
		/// </summary>
		private System.Collections.ArrayList formatProviders = null;
		private System.IFormatProvider formatProvider = null;

		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Creates an instance of the FormatProviderPropertyEditor class.
		/// </summary>
		/// <param name="formatProvider">The IFormatProvider for which we will ask the developer. The instance passed will be pre-checked when the form is displayed.</param>
        public FormatProviderPropertyEditor(ref System.IFormatProvider formatProvider)
		{
			// The argument is passed by ref but only its value is kept; the choice is returned
			// through FormatProvider, never written back to the caller's variable.
			this.formatProvider = formatProvider;
			InitializeComponent();

            // Resource strings replace the designer's fixed button and title text after
            // InitializeComponent runs.
            this.cancelButton.Text = SR.GetString("FmtPrvdrCancel");
            this.okButton.Text = SR.GetString("FmtPrvdrOK");
            this.Text = SR.GetString("FmtPrvdrTitle");
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.cultureInfoView = new System.Windows.Forms.ListView();
			this.splitter1 = new System.Windows.Forms.Splitter();
			this.panel1 = new System.Windows.Forms.Panel();
			this.cancelButton = new System.Windows.Forms.Button();
			this.okButton = new System.Windows.Forms.Button();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// cultureInfoView
			// 
			this.cultureInfoView.Dock = System.Windows.Forms.DockStyle.Top;
			this.cultureInfoView.Name = "cultureInfoView";
			this.cultureInfoView.Size = new System.Drawing.Size(446, 252);
			this.cultureInfoView.TabIndex = 3;
			this.cultureInfoView.SelectedIndexChanged += new System.EventHandler(this.cultureInfoView_SelectedIndexChanged);
			// 
			// splitter1
			// 
			this.splitter1.Dock = System.Windows.Forms.DockStyle.Top;
			this.splitter1.Location = new System.Drawing.Point(0, 252);
			this.splitter1.Name = "splitter1";
			this.splitter1.Size = new System.Drawing.Size(446, 3);
			this.splitter1.TabIndex = 4;
			this.splitter1.TabStop = false;
			// 
			// panel1
			// 
			this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
																		   this.cancelButton,
																		   this.okButton});
			this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.panel1.Location = new System.Drawing.Point(0, 255);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(446, 31);
			this.panel1.TabIndex = 5;
			// 
			// cancelButton
			// 
			this.cancelButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.cancelButton.Location = new System.Drawing.Point(366, 5);
			this.cancelButton.Name = "cancelButton";
			this.cancelButton.TabIndex = 7;
			this.cancelButton.Text = "Cancel";
			this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
			// 
			// okButton
			// 
			this.okButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.okButton.Location = new System.Drawing.Point(286, 5);
			this.okButton.Name = "okButton";
			this.okButton.TabIndex = 6;
			this.okButton.Text = "OK";
			this.okButton.Click += new System.EventHandler(this.okButton_Click);
			// 
			// FormatProvidersPropertyEditor
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(446, 286);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.panel1,
																		  this.splitter1,
																		  this.cultureInfoView});
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
			this.Name = "FormatProviderPropertyEditor";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Text = "FormatProvider Property Editor";
			this.Load += new System.EventHandler(this.FormatProviderPropertyEditor_Load);
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

        /// <summary>
        /// Clears items and columns first so calling it again rebuilds the view rather than adding
        /// duplicate columns.
        /// </summary>
        private void InitializeListView()
        {
            // Initialize the ListView.
            cultureInfoView.Items.Clear();
            cultureInfoView.Columns.Clear();

            // Column headers can't be clicked.
            cultureInfoView.HeaderStyle = ColumnHeaderStyle.Nonclickable;
            // Disable the ability to directly edit item text.
            cultureInfoView.LabelEdit = false;
            // Set the view to show details.
            cultureInfoView.View = View.Details;
            // Select the entire row when clicked.
            cultureInfoView.FullRowSelect = true;
            // only allow single-select
            cultureInfoView.MultiSelect = false;

            // Create some columns.
            cultureInfoView.Columns.Add(SR.GetString("LDR_FormatProviderPropertyEditor_ListViewColumnText_LocaleID"), 75, HorizontalAlignment.Right);
            cultureInfoView.Columns.Add(SR.GetString("LDR_FormatProviderPropertyEditor_ListViewColumnText_DisplayName"), 150, HorizontalAlignment.Left);
            cultureInfoView.Columns.Add(SR.GetString("LDR_FormatProviderPropertyEditor_ListViewColumnText_NativeName"), 200, HorizontalAlignment.Left);
        }

        /// <summary>
        /// Populates the list view with CultureInfo instances installed on the machine.
        /// </summary>
        protected virtual void PopulateListViewWithCultureInfo()
        {
            InitializeListView();

            // Cleared together with the list view so both stay index-aligned.
            if (null != formatProviders)
                formatProviders.Clear();
            else
                formatProviders = new ArrayList();

            // Neutral cultures are requested but skipped below, so they never add a row.
            CultureInfo[] cultures = CultureInfo.GetCultures(CultureTypes.NeutralCultures | CultureTypes.SpecificCultures | CultureTypes.InstalledWin32Cultures);

            CultureInfo ci = null;
            IFormatProvider fmtProvider = null;

            for (int i = 0; i < cultures.Length; i++)
            {
                fmtProvider = null;

                ci = cultures[i];

                // Neutral cultures are left out, so only specific cultures are listed.
                if (!ci.IsNeutralCulture)
                {
                    fmtProvider = ci as IFormatProvider;
                }

                if (null != fmtProvider)
                {
                    string lcid = ci.LCID.ToString();
                    string displayName = ci.DisplayName;
                    string nativeName = ci.NativeName;

                    ListViewItem item = new ListViewItem(lcid);
                    item.SubItems.Add(displayName);
                    item.SubItems.Add(nativeName);

                    this.cultureInfoView.Items.Add(item);

                    // Added right after its row so the index matches the row's index.
                    formatProviders.Add(fmtProvider);

                    //If we are dealing with a culture, then we need to have it selected on load.
                    if (null != this.formatProvider && this.formatProvider is CultureInfo)
                    {
                        CultureInfo cultureInfo = this.formatProvider as CultureInfo;
                        
                        // Matching is by LCID, so a custom CultureInfo with the same LCID
                        // preselects the built-in culture's row.
                        if (cultureInfo.LCID == ci.LCID)
                        {
                            item.Selected = true;
                            item.EnsureVisible();
                        }
                    }
                }
            }

            // Turned off after filling, since preselecting a row above may already have raised
            // SelectedIndexChanged and enabled it.
            this.okButton.Enabled = false;         
        }

        #region Event handler for FormatProvidersPropertyEditor.Load
		/// <summary>
		/// Populates the list view with the installed cultures.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FormatProviderPropertyEditor_Load(object sender, System.EventArgs e)
		{
			this.PopulateListViewWithCultureInfo();
		}
		#endregion

		#region Event handlers for FormatProvidersPropertyEditor buttons

		private void okButton_Click(object sender, System.EventArgs e)
		{
            // With no selected row the previous provider is kept, so OK leaves the value
            // unchanged.
            if (this.cultureInfoView.SelectedItems.Count > 0)
			    this.formatProvider = formatProviders[this.cultureInfoView.SelectedItems[0].Index] as System.IFormatProvider;
			this.Close();
		}

		private void cancelButton_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
		#endregion
		#region Event handler for cultureInfoView.SelectedIndexChanged
		/// <summary>
		/// Sets flag so that we know that the listview has a selected item.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void cultureInfoView_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// The button stays enabled even if the selection later becomes empty; OK then keeps
			// the previous value.
			this.okButton.Enabled = true;
		}
		#endregion

		#region FormatProviders
		/// <summary>
		/// Returns the selected IFormatProvider.
		/// </summary>
		public System.IFormatProvider FormatProvider
		{
			get { return this.formatProvider; }
		}
		#endregion
	}
	#endregion
    
	#region FormatProviderTypeConverter Class

    /// <summary>
    /// Represents a class that provides conversion to and from types.
    /// </summary>
    public sealed class FormatProviderTypeConverter : TypeConverter
    {
        /// <summary>
        /// Returns whether this converter can convert an object of the given type to the type of this converter, using the specified context.
        /// </summary>
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            // Instance descriptors are offered so the designer can serialize the value as code.
            if (destinationType == typeof(InstanceDescriptor))
                return true;
            return base.CanConvertTo(context, destinationType);
        }

        /// <summary>
        /// Converts the given value to the specified type, using the specified context and culture information.
        /// </summary>
        public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
        {
            if ( destinationType == null )
		        throw new ArgumentNullException( SR.GetString( "LE_V2_Exception_0" ));

	        if ( destinationType == typeof( InstanceDescriptor ) &&
		        value is CultureInfo )
	        {
		        ConstructorInfo cultureCtor = typeof( CultureInfo ).GetConstructor( new Type[]{ typeof( string ) } );
		        return new InstanceDescriptor( cultureCtor, new Object[]{ ((CultureInfo)value).Name } );
	        }

	        if ( destinationType == typeof( InstanceDescriptor ) &&
		        value is IFormatProvider )
	        {
		        Type t = typeof( IFormatProvider );
		        // IFormatProvider is an interface, so reflection finds no constructor and this
		        // always falls through to the base conversion.
		        ConstructorInfo ci = t.GetConstructor(new Type[]{});

		        if (ci != null)
		        {
			        return new InstanceDescriptor(ci, new Object[]{});
		        }
	        }

	        return base.ConvertTo( context, culture, value, destinationType );
        }
    }

	#endregion

	#region FormatProviderEditor Class
	/// <summary>
	/// Represents a FormatProvider property editor class.
	/// </summary>
	public class FormatProviderEditor: System.Drawing.Design.UITypeEditor
	{
		private System.Windows.Forms.Design.IWindowsFormsEditorService edSvc = null;

		/// <summary>
		/// Returns the edit style of the IFormatProvider type editor.
		/// </summary>
        /// <param name="context">An ITypeDescriptorContext that is used to gain additional context information.</param>
		/// <returns></returns>
		public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
		{            
			// A modal dialog is used to edit the value.
			return UITypeEditorEditStyle.Modal;
		}

		/// <summary>
		/// Edits the specified value using the editor style indicated by GetEditStyle.
		/// </summary>
        /// <param name="context">An ITypeDescriptorContext that is used to gain additional context information.</param>
        /// <param name="provider">An IServiceProvider.</param>
        /// <param name="value">The object to be edited.</param>
		/// <returns></returns>
		public override object EditValue(ITypeDescriptorContext context, System.IServiceProvider provider, object value)
		{
            // Assumes the host supplies the editor service; with none, the ShowDialog call below
            // throws.
            this.edSvc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));

            
			IFormatProvider fmtProviderInstance = value as IFormatProvider;

			// The dialog opens with the current value, whose culture row is preselected when it is
			// a CultureInfo.
			FormatProviderPropertyEditor piForm = new FormatProviderPropertyEditor(ref fmtProviderInstance);

            this.edSvc.ShowDialog(piForm);
				
			// The dialog result is not checked; Cancel returns the original value only because the
			// form never changes it unless OK was pressed with a row selected.
			value = piForm.FormatProvider;
			
			
				return value;
		}
	}
    #endregion
}
