#region Using directives

using System;
using System.Resources ;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using Infragistics.Shared;

#endregion Using directives

namespace Infragistics.Win.UltraWinDock.Design
{
	/// <summary>
	/// Dialog used to dock a set of controls in a new dock area.
	/// </summary>
	public class DockControlsForm : System.Windows.Forms.Form
	{
		private System.Windows.Forms.ComboBox comboDockedLocation;
		private System.Windows.Forms.Button buttonOk;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Label labelDockedLocation;
		private System.Windows.Forms.Label labelSelectedControls;
		//ButtonWithoutFocus
		private DockControlsForm.ButtonWithoutFocus buttonUp;
		private DockControlsForm.ButtonWithoutFocus buttonDown;
		private System.Windows.Forms.Label labelGroupType;
		private System.Windows.Forms.ComboBox comboChildPaneStyle;
		private System.Windows.Forms.ListView listViewControls;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		// The Ultra DockManager owning this dock area
		private UltraDockManager manager = null;

		#region Constructor

		/// <summary>
		/// Creates the new dock area dialog. The manager has to be assigned before
		/// InitializeListView, which reads it to decide whether OK is enabled.
		/// </summary>
		public DockControlsForm( UltraDockManager manager, ICollection controls )
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.manager = manager;

			// Initialize the list of available controls 
			// that can be docked.
			this.InitializeListView( controls );

			// Initiaze localized captions.
			this.InitializeLocalizedCaptions();

			Utilities.PositionDialogButtons( "DockControlsFormButtonSize", new Button [] { this.buttonCancel, this.buttonOk } );
		}
		#endregion Constructor

		#region Destructor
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
		}
		#endregion Destructor

		#region Windows Form Designer generated code

		#region InitializeComponent
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(DockControlsForm));
			this.listViewControls = new System.Windows.Forms.ListView();
			this.comboDockedLocation = new System.Windows.Forms.ComboBox();
			this.buttonOk = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.labelDockedLocation = new System.Windows.Forms.Label();
			this.labelSelectedControls = new System.Windows.Forms.Label();
			this.buttonUp = new DockControlsForm.ButtonWithoutFocus();
			this.buttonDown = new DockControlsForm.ButtonWithoutFocus();
			this.labelGroupType = new System.Windows.Forms.Label();
			this.comboChildPaneStyle = new System.Windows.Forms.ComboBox();
			this.SuspendLayout();
			// 
			// listViewControls
			// 
			this.listViewControls.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right)));
			this.listViewControls.LabelEdit = true;
			this.listViewControls.Location = new System.Drawing.Point(8, 24);
			this.listViewControls.MultiSelect = false;
			this.listViewControls.Name = "listViewControls";
			this.listViewControls.Size = new System.Drawing.Size(274, 88);
			this.listViewControls.TabIndex = 1;
			this.listViewControls.View = System.Windows.Forms.View.List;
			this.listViewControls.SelectedIndexChanged += new System.EventHandler(this.listViewControls_SelectedIndexChanged);
			// 
			// comboDockedLocation
			// 
			this.comboDockedLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboDockedLocation.Location = new System.Drawing.Point(112, 120);
			this.comboDockedLocation.Name = "comboDockedLocation";
			this.comboDockedLocation.Size = new System.Drawing.Size(200, 21);
			this.comboDockedLocation.TabIndex = 5;
			// 
			// buttonOk
			// 
			this.buttonOk.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOk.Enabled = false;
			this.buttonOk.Location = new System.Drawing.Point(160, 176);
			this.buttonOk.Name = "buttonOk";
			this.buttonOk.Size = new System.Drawing.Size(72, 24);
			this.buttonOk.TabIndex = 8;
			this.buttonOk.Text = "&OK";
			this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
			// 
			// buttonCancel
			// 
			this.buttonCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right);
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Location = new System.Drawing.Point(240, 176);
			this.buttonCancel.Name = "buttonCancel";
			this.buttonCancel.Size = new System.Drawing.Size(72, 24);
			this.buttonCancel.TabIndex = 9;
			this.buttonCancel.Text = "&Cancel";
			// 
			// labelDockedLocation
			// 
			this.labelDockedLocation.AutoSize = true;
			this.labelDockedLocation.Location = new System.Drawing.Point(8, 122);
			this.labelDockedLocation.Name = "labelDockedLocation";
			this.labelDockedLocation.Size = new System.Drawing.Size(103, 13);
			this.labelDockedLocation.TabIndex = 4;
			this.labelDockedLocation.Text = "DockArea Location:";
			// 
			// labelSelectedControls
			// 
			this.labelSelectedControls.AutoSize = true;
			this.labelSelectedControls.Location = new System.Drawing.Point(8, 8);
			this.labelSelectedControls.Name = "labelSelectedControls";
			this.labelSelectedControls.Size = new System.Drawing.Size(97, 13);
			this.labelSelectedControls.TabIndex = 0;
			this.labelSelectedControls.Text = "Selected Controls:";
			// 
			// buttonUp
			// 
			this.buttonUp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonUp.Image = ((System.Drawing.Bitmap)(resources.GetObject("buttonUp.Image")));
			this.buttonUp.Location = new System.Drawing.Point(288, 40);
			this.buttonUp.Name = "buttonUp";
			this.buttonUp.Size = new System.Drawing.Size(24, 24);
			this.buttonUp.TabIndex = 2;
			this.buttonUp.Click += new System.EventHandler(this.buttonUp_Click);
			// 
			// buttonDown
			// 
			this.buttonDown.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.buttonDown.Image = ((System.Drawing.Bitmap)(resources.GetObject("buttonDown.Image")));
			this.buttonDown.Location = new System.Drawing.Point(288, 72);
			this.buttonDown.Name = "buttonDown";
			this.buttonDown.Size = new System.Drawing.Size(24, 24);
			this.buttonDown.TabIndex = 3;
			this.buttonDown.Click += new System.EventHandler(this.buttonDown_Click);
			// 
			// labelGroupType
			// 
			this.labelGroupType.AutoSize = true;
			this.labelGroupType.Location = new System.Drawing.Point(8, 148);
			this.labelGroupType.Name = "labelGroupType";
			this.labelGroupType.Size = new System.Drawing.Size(91, 13);
			this.labelGroupType.TabIndex = 6;
			this.labelGroupType.Text = "Child Pane Style:";
			// 
			// comboChildPaneStyle
			// 
			this.comboChildPaneStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboChildPaneStyle.Location = new System.Drawing.Point(112, 144);
			this.comboChildPaneStyle.Name = "comboChildPaneStyle";
			this.comboChildPaneStyle.Size = new System.Drawing.Size(200, 21);
			this.comboChildPaneStyle.TabIndex = 7;
			// 
			// DockControlsForm
			// 
			this.AcceptButton = this.buttonOk;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.CancelButton = this.buttonCancel;
			this.ClientSize = new System.Drawing.Size(322, 206);
			this.Controls.Add(this.comboChildPaneStyle);
			this.Controls.Add(this.labelGroupType);
			this.Controls.Add(this.labelSelectedControls);
			this.Controls.Add(this.labelDockedLocation);
			this.Controls.Add(this.buttonDown);
			this.Controls.Add(this.buttonUp);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOk);
			this.Controls.Add(this.comboDockedLocation);
			this.Controls.Add(this.listViewControls);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "DockControlsForm";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "New DockArea";
			this.Load += new System.EventHandler(this.DockControlsForm_Load);
			this.ResumeLayout(false);

		}
		#endregion InitializeComponent

		/// <summary>
		/// Fires when the form loads
		/// </summary>
		private void DockControlsForm_Load(object sender, System.EventArgs e)
		{
			// The combos are filled on Load with DockedLeft and VerticalSplit preselected.
			this.InitializeCombo( this.comboDockedLocation, DockedLocation.DockedLeft );
			this.InitializeCombo( this.comboChildPaneStyle, ChildPaneStyle.VerticalSplit );

			this.SortCombo( this.comboChildPaneStyle );
			this.SortCombo( this.comboDockedLocation );

		}

		#region SortCombo
		/// <summary>
		/// Sorts the combo and ensures the current selection stays the same
		/// </summary>
		/// <param name="combo">The combo to sort</param>
		private void SortCombo( ComboBox combo )
		{
			// Get the current selected item
			object selected = combo.SelectedItem;

			// Sort the combo
			combo.Sorted = true;

			// Now, restore the selection.
			combo.SelectedItem = selected;
		}
		#endregion SortCombo

		#region InitializeCombo

		/// <summary>
		/// Initialize the combos with the passed in Enum value as the 
		/// default Enum for fill the combo.
		/// </summary>
		/// <param name="cbo">The combo the populate</param>
		/// <param name="defaultEnum">The default enumeration to start from</param>
		private void InitializeCombo( ComboBox cbo, Enum defaultEnum )
		{
			if ( cbo == null )
				return;

			Type enumType = defaultEnum.GetType();

			// Clear the combo.
			cbo.Items.Clear();

			string[] names = Enum.GetNames( enumType );
			int nValue  = 0;

			foreach ( string name in names )
			{
				// Items hold the enum values themselves, shown by their names, so buttonOk_Click
				// can cast SelectedItem straight back to the enum.
				nValue = cbo.Items.Add( Enum.Parse( enumType, name ) );

				if ( defaultEnum.Equals( Enum.Parse( enumType, name ) ) )
					cbo.SelectedIndex = nValue;
			}
		}
		#endregion InitializeCombo
        
        #region InitializeListView

		/// <summary>
		/// Initialize the list of controls that the user can 
		/// choose to group
		/// </summary>
		/// <param name="controls">The preset list</param>
		private void InitializeListView( ICollection controls )
		{
			// Check that the collection is not null.
			if ( controls != null )
			{
				// A null collection leaves the list empty, and OK then stays disabled. Items that
				// are not controls are skipped.
				foreach ( object obj in controls )
				{
					Control cntrl = obj as Control;

					// Since controls can contain any type is a child
					// controls collection, insure that only 
					// non-ultra ultrawindockablepane_base derived controls are shown
					if ( cntrl != null && ! ( cntrl is DockControlBase ) )
					{
                        // A sited control shows its design-time site name, otherwise its Name.
                        // LabelEdit is on, so the user can change this text, and buttonOk_Click
                        // passes the edited text to the new pane.
                        ListViewItem item = new ListViewItem((cntrl.Site != null) ? cntrl.Site.Name : cntrl.Name);
						
                        // The control is kept in Tag for buttonOk_Click.
                        item.Tag = cntrl;
						this.listViewControls.Items.Add( item ); 
					}
				}
			}

			// Nothing is selected yet, so this disables both arrow buttons.
			this.UpdateUpDownButtonStates();

			// Only enable the ok button if there are items.
			//
			this.buttonOk.Enabled = this.listViewControls.Items.Count > 0 && this.manager != null;
		}
		#endregion InitializeListView

		#region buttonOk_Click
		/// <summary>
		/// On a button ok click, we create a new ultradockmanagerpane based on the 
		/// passed in data (docklocation, name(s) and the UltraControlBrowser
		/// </summary>
		private void buttonOk_Click(object sender, System.EventArgs e)
		{
			// Figure out the user selected docking location (primary)
			DockedLocation location = (DockedLocation)comboDockedLocation.SelectedItem ;

			// Create a new automatically docked pane
			DockAreaPane pane = new DockAreaPane( location );

			// Because we are showing child panes, make sure we set the automatically
			// created panes child style
			pane.ChildPaneStyle = (ChildPaneStyle)this.comboChildPaneStyle.SelectedItem;
			
			// Create a pane for each item in the list view
			foreach ( ListViewItem item in this.listViewControls.Items )
			{
					// Create a new dockable window
					DockableControlPane dcp = new DockableControlPane( null, item.Text, item.Tag as Control );

					// Add it to panes collection

					pane.Panes.Add( dcp );
			}
			// OK is only enabled when a manager was given, so it is not null here. Child panes
			// were added in list view order, which the up and down buttons set. The button's
			// DialogResult closes the dialog after this handler.
			this.manager.DockAreas.Add( pane ) ;
		}
		#endregion buttonOk_Click

		#region listViewControls_SelectedIndexChanged
		/// <summary>
		/// Fires when the selection of the list view changes
		/// </summary>
		private void listViewControls_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			this.UpdateUpDownButtonStates();
		}

		#endregion listViewControls_SelectedIndexChanged

		#region UpdateUpDownButtonStates
		/// <summary>
		/// Update the button states on the form, depending
		/// on what is selected in the list view.
		/// </summary>
		private void UpdateUpDownButtonStates()
		{
			// MultiSelect is off, so only the first selected index matters.
			if ( this.listViewControls.SelectedIndices.Count == 0 )
			{
				// If nothing is selected, disable both the 
				// up and down buttons.
				this.buttonUp.Enabled = this.buttonDown.Enabled = false;
				return;
			}

			int index = this.listViewControls.SelectedIndices[ 0 ];

			// The first item cannot move up and the last cannot move down. With a single item,
			// both stay disabled.
			this.buttonUp.Enabled = index > 0;
			this.buttonDown.Enabled = index < this.listViewControls.Items.Count - 1;
		}
		#endregion UpdateUpDownButtonStates

		#region buttonUp_Click
		/// <summary>
		/// Fires the buttonUp is clicked
		/// </summary>
		private void buttonUp_Click(object sender, System.EventArgs e)
		{
			// Move the selected item up in the list view
			this.MoveSelectedItem( this.listViewControls, true );
		}

		#endregion buttonUp_Click

		#region buttonDown_Click
		/// <summary>
		/// Fires when the buttonDown is clicked
		/// </summary>
		private void buttonDown_Click(object sender, System.EventArgs e)
		{
			// Move the selectedItem down in the list view
			this.MoveSelectedItem( this.listViewControls, false );
		}
		#endregion buttonDown_Click

		#region MoveSelectedItem
		/// <summary>
		/// Used to move a selected item in a list view
		/// </summary>
		/// <param name="listView">The list view that contains the selected item</param>
		/// <param name="up">If True, move the item up in the list view, or down</param>
		void MoveSelectedItem( ListView listView, bool up )
		{
			if ( listView == null || listView.SelectedItems.Count == 0 )
				return;

			// The target index is taken before the item is removed. Moving A down in A, B, C gives
			// index 1. After removal the list is B, C, and inserting at 1 gives B, A, C.
			int index = listView.SelectedIndices[ 0 ];
			ListViewItem itemToCopy = listView.SelectedItems[ 0 ];

			if ( up )
				index--;
			else
				index++;

			// Use more efficient simple comparisions rather than Max/Min
			//
			if ( index > listView.Items.Count - 1 )
				index = listView.Items.Count - 1;
			else if ( 0 > index )
				index = 0;

			// Remove the item
			listView.Items.Remove( itemToCopy );

			// Insert the item at the new index
			listView.Items.Insert( index, itemToCopy );
		}
		#endregion MoveSelectedItem

		#region InitializeLocalizedCaptions
		/// <summary>
		/// These resource strings replace the captions set in InitializeComponent.
		/// </summary>
		private void InitializeLocalizedCaptions()
		{
			this.buttonCancel.Text			= SR.GetString( "DockControlsDlgCancel" ) ;
			this.buttonOk.Text				= SR.GetString( "DockControlsDlgOK" );
			this.labelDockedLocation.Text	= SR.GetString( "DockControlsDlgDockedLocation" );
			this.labelSelectedControls.Text	= SR.GetString( "DockControlsDlgSelectedControls" );
			this.labelGroupType.Text		= SR.GetString( "DockControlsDlgGroupType" );
			this.Text						= SR.GetString( "DockControlsDlgTitle" );
		}
		#endregion InitializeLocalizedCaptions

		#region ButtonWithoutFocus
		// Deriving from button with the style that prevents focus lets
		// the user keep seeing the list view's selected item when
		// clicking on the up or down button.
		/// <summary>
		/// Buttons that don't accept input focus.
		/// </summary>
		internal class ButtonWithoutFocus : System.Windows.Forms.Button
		{
			public ButtonWithoutFocus()
			{
				this.SetStyle( ControlStyles.Selectable, false );
			}
		}
		#endregion // ButtonWithoutFocus
	}
	#endregion Windows Form Designer generated code
}
