/*
 * Shows the explorer bar's groups as a checked list, where a check mark means the group is visible
 * and the row order is the group order. The constructor sets captions from the resource table, and
 * Load fills the list from the bar's Groups, keeping each group in its item's Tag. The move
 * buttons reorder rows only within the list, so nothing reaches the bar until OK. OK then toggles
 * visibility where a check differs and reorders the groups to match the rows. A check change on a
 * group that may not be hidden is undone afterwards through a deferred call.
 */
namespace Infragistics.Win.UltraWinExplorerBar
{
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	using Infragistics.Shared;

	/// <summary>
	/// NavigationPaneOptions dialog.
	/// </summary>
	public class NavigationPaneOptionsDialog : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button cmdMoveUp;
		private System.Windows.Forms.Button cmdMoveDown;
		private System.Windows.Forms.Button cmdReset;
		private System.Windows.Forms.Button cmdCancel;
		private System.Windows.Forms.Button cmdOK;
		private System.Windows.Forms.ListView lvGroups;
		private System.Windows.Forms.ColumnHeader columnHeader1;

        /// <summary>
        /// Check value to write back to the row at itemIndexToReset: the value the row had before
        /// the rejected change.
        /// </summary>
        private bool itemCheckStateResetValue;		

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		
		private UltraExplorerBar explorerBar = null;
		/// <summary>
		/// True while Load fills the list, so lvGroups_ItemCheck ignores check changes made during
		/// setup.
		/// </summary>
		private bool loading = false;
		
		private int					itemIndexToReset	= 0;
		/// <summary>
		/// Set just before the deferred restore, so the ItemCheck raised by ResetItemCheckedState
		/// itself is skipped rather than handled as a new user change.
		/// </summary>
		private bool				ignoreNextItemCheck	= false;

		/// <summary>
		/// Constructor. Infrastructure. Do not use.
		/// </summary>
		/// <param name="explorerBar"></param>
		internal NavigationPaneOptionsDialog( UltraExplorerBar explorerBar )
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			
			this.InitializeDialogStrings( );

			this.explorerBar = explorerBar;

			// These lines turn ControlBox back on after the designer set it off, so the system
			// menu shows while the minimize and maximize boxes stay off.
			this.MaximizeBox = true;
			this.MinimizeBox = true;
			this.ControlBox = true;

			this.FormBorderStyle = FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
		}

		/// <summary>
		/// Initializes the bit of resource strings in the dialog.
		/// </summary>
		private void InitializeDialogStrings( )
		{
			this.Text = SR.GetString( "NavigationPaneOptionsDialog_Caption" );
			this.label1.Text = SR.GetString( "NavigationPaneOptionsDialog_Label" ) + "  ";
			this.cmdMoveUp.Text = SR.GetString( "NavigationPaneOptionsDialog_MoveUpButton" );
			this.cmdMoveDown.Text = SR.GetString( "NavigationPaneOptionsDialog_MoveDownButton" );
			this.cmdReset.Text = SR.GetString( "NavigationPaneOptionsDialog_ResetButton" );
			this.cmdOK.Text = SR.GetString( "NavigationPaneOptionsDialog_OKButton" );
			this.cmdCancel.Text = SR.GetString( "NavigationPaneOptionsDialog_CancelButton" );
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
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.cmdMoveUp = new System.Windows.Forms.Button();
			this.cmdMoveDown = new System.Windows.Forms.Button();
			this.cmdReset = new System.Windows.Forms.Button();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.cmdOK = new System.Windows.Forms.Button();
			this.lvGroups = new System.Windows.Forms.ListView();
			this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(5, 8);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(152, 14);
			this.label1.TabIndex = 0;
			this.label1.Text = "Display &buttons in this order  ";
			// 
			// groupBox1
			// 
			this.groupBox1.Location = new System.Drawing.Point(16, 14);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(290, 2);
			this.groupBox1.TabIndex = 1;
			this.groupBox1.TabStop = false;
			// 
			// cmdMoveUp
			// 
			this.cmdMoveUp.Location = new System.Drawing.Point(235, 29);
			this.cmdMoveUp.Name = "cmdMoveUp";
			this.cmdMoveUp.Size = new System.Drawing.Size(72, 22);
			this.cmdMoveUp.TabIndex = 3;
			this.cmdMoveUp.Text = "Move &Up";
			this.cmdMoveUp.Click += new System.EventHandler(this.cmdMoveUp_Click);
			// 
			// cmdMoveDown
			// 
			this.cmdMoveDown.Location = new System.Drawing.Point(235, 59);
			this.cmdMoveDown.Name = "cmdMoveDown";
			this.cmdMoveDown.Size = new System.Drawing.Size(72, 22);
			this.cmdMoveDown.TabIndex = 4;
			this.cmdMoveDown.Text = "Move &Down";
			this.cmdMoveDown.Click += new System.EventHandler(this.cmdMoveDown_Click);
			// 
			// cmdReset
			// 
			this.cmdReset.Location = new System.Drawing.Point(235, 98);
			this.cmdReset.Name = "cmdReset";
			this.cmdReset.Size = new System.Drawing.Size(72, 22);
			this.cmdReset.TabIndex = 5;
			this.cmdReset.Text = "&Reset";
			this.cmdReset.Visible = false;
			this.cmdReset.Click += new System.EventHandler(this.cmdReset_Click);
			// 
			// cmdCancel
			// 
			this.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdCancel.Location = new System.Drawing.Point(235, 153);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(72, 22);
			this.cmdCancel.TabIndex = 7;
			this.cmdCancel.Text = "Cancel";
			// 
			// cmdOK
			// 
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.cmdOK.Location = new System.Drawing.Point(155, 153);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(72, 22);
			this.cmdOK.TabIndex = 6;
			this.cmdOK.Text = "OK";
			this.cmdOK.Click += new System.EventHandler(this.cmdOK_Click);
			// 
			// lvGroups
			// 
			this.lvGroups.CheckBoxes = true;
			this.lvGroups.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
																					   this.columnHeader1});
			this.lvGroups.FullRowSelect = true;
			this.lvGroups.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
			this.lvGroups.HideSelection = false;
			this.lvGroups.Location = new System.Drawing.Point(16, 29);
			this.lvGroups.MultiSelect = false;
			this.lvGroups.Name = "lvGroups";
			this.lvGroups.Size = new System.Drawing.Size(209, 113);
			this.lvGroups.TabIndex = 2;
			this.lvGroups.View = System.Windows.Forms.View.Details;
			this.lvGroups.SelectedIndexChanged += new System.EventHandler(this.lvGroups_SelectedIndexChanged);
			this.lvGroups.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.lvGroups_ItemCheck);
			// 
			// columnHeader1
			// 
			this.columnHeader1.Width = 200;
			// 
			// NavigationPaneOptionsDialog
			// 
			this.AcceptButton = this.cmdOK;
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 14);
			this.CancelButton = this.cmdCancel;
			this.ClientSize = new System.Drawing.Size(314, 184);
			this.ControlBox = false;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.lvGroups,
																		  this.cmdMoveUp,
																		  this.label1,
																		  this.groupBox1,
																		  this.cmdMoveDown,
																		  this.cmdReset,
																		  this.cmdCancel,
																		  this.cmdOK});
			this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "NavigationPaneOptionsDialog";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Navigation Pane Options";
			this.Load += new System.EventHandler(this.NavigationPaneOptionsDialog_Load);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// UltraExplorerBar object this dialog is for.
		/// </summary>
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public UltraExplorerBar ExplorerBar
		{
			get
			{
				return this.explorerBar;
			}
		}

		/// <summary>
		/// Reset button of this dialog.
		/// </summary>
		[ Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden ) ]
		public Button ResetButton
		{
			get
			{
				return this.cmdReset;
			}
		}

		private void NavigationPaneOptionsDialog_Load(object sender, System.EventArgs e)
		{
			this.loading = true;

			this.LoadGroupList( );

			this.SetButtonsEnabledStatus( );

			// When groups can't be reordered, the move buttons are hidden and OK and Cancel take
			// their places at the top of the button column.
			if ( ! this.ExplorerBar.NavigationAllowGroupReorder )
			{
				this.cmdMoveUp.Visible = this.cmdMoveDown.Visible = false;
				this.cmdOK.Location = cmdMoveUp.Location;
				this.cmdCancel.Location = cmdMoveDown.Location;
			}

			this.loading = false;
		}

		private void cmdOK_Click(object sender, System.EventArgs e)
		{
			// BeginUpdate and EndUpdate bracket every visibility and order change so they apply as
			// one batch.
			this.explorerBar.BeginUpdate( );
		
			// Set the visibility of the groups first.
            //
			foreach ( ListViewItem item in this.lvGroups.Items )
			{
				UltraExplorerBarGroup group = item.Tag as UltraExplorerBarGroup;
				if ( null != group && group.Visible != item.Checked )
				{
					explorerBar.ToggleGroupVisibility( group );
				}
			}

			bool needUpdatePosition = false;
			// Example: groups A, B, C with rows reordered to A, C, B give [0, 2, 1]; row 1 holds
			// index 2, so the reorder runs. If every row matches its index, no reorder happens.
			int[] newIndexes = new int[ this.lvGroups.Items.Count ];
					
			// Now set the indexes. Create a new array to be passed to
			// the reorder method indicating oldIndex of every item in the
			// new index corresponding to the item in the collection.
            //
			for ( int i = 0; i < this.lvGroups.Items.Count; i++ )
			{
				ListViewItem item = this.lvGroups.Items[i];
				UltraExplorerBarGroup group = item.Tag as UltraExplorerBarGroup;
				
				// If the index of the item is different than i, we need
                // to move this item
                //
				if ( group.Index != i )
					needUpdatePosition = true;

				// We can directly supply this number to the reorder method since that's
                // what it expects.
                //
				newIndexes[i] = group.Index;
			}
			
			// At the end if we need to reorder, reorder.
            //
			if ( needUpdatePosition )
				this.ExplorerBar.Groups.InternalReorder( newIndexes, true );

			this.explorerBar.EndUpdate( );
		}

		private void cmdMoveUp_Click(object sender, System.EventArgs e)
		{
			// The button is enabled only while a row is selected, so SelectedItems[0] exists. The
			// row above is moved below the selection instead of moving the selection itself. With
			// the selection at 2, row 1 is removed, the selection shifts to 1, and the removed row
			// goes back in at 2.
			ListViewItem itemToMove = this.lvGroups.SelectedItems[0];
			int index = itemToMove.Index;

			if ( index > 0 )
			{
				ListViewItem oldItem = this.lvGroups.Items[index - 1];

				this.lvGroups.Items.Remove( oldItem );
				// The type of items in the lvGroups is UltraExplorerBarGroup.

				this.lvGroups.Items.Insert( index, oldItem );
				// Re-selects the moved row and refreshes the buttons for its new position.
				itemToMove.Selected = true;
				this.SetButtonsEnabledStatus( );
			}
		}

		private void cmdMoveDown_Click(object sender, System.EventArgs e)
		{
			ListViewItem itemToMove = this.lvGroups.SelectedItems[ 0 ];
			int index = itemToMove.Index;

			if ( index < this.lvGroups.Items.Count - 1 )
			{
				// Mirrors Move Up: the row below is inserted at the selection's index, pushing the
				// selection down one. With three rows and the selection at 1, it ends at 2, which
				// disables Move Down.
				ListViewItem observedItem = this.lvGroups.Items[ index + 1 ];

				this.lvGroups.Items.Remove( observedItem );

				this.lvGroups.Items.Insert( index, observedItem );
				itemToMove.Selected = true;
				this.SetButtonsEnabledStatus( );
			}
		}

		private void cmdReset_Click(object sender, System.EventArgs e)
		{
			// Currently pressing the reset button has no effect.
		}

		private void lvGroups_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			this.SetButtonsEnabledStatus( );
		}

        private void lvGroups_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
			// Swallows the one ItemCheck raised when ResetItemCheckedState writes the old value
			// back.
			if ( this.ignoreNextItemCheck )
			{
				this.ignoreNextItemCheck = false;
				return;
			}

			if ( this.loading )
				return;
			
			UltraExplorerBarGroup group = this.lvGroups.Items[e.Index].Tag as UltraExplorerBarGroup;
			// ItemCheck fires before the new value is applied, so setting Checked here would be
			// overwritten. The value before the change is saved instead, and BeginInvoke restores
			// it after the change has gone through.
			if ( null != group && false == group.SettingsResolved.NavigationAllowHide )
			{
				this.itemIndexToReset		= e.Index;
				this.itemCheckStateResetValue = CheckState.Checked == e.CurrentValue ? true : false;
				
				// The checked state of the item gets restored in ResetItemCheckedState.
				//
				this.ignoreNextItemCheck = true;
				this.BeginInvoke( new MethodInvoker( this.ResetItemCheckedState ) );
			}
		}

		private void LoadGroupList( )
		{
			// With no explorer bar the list stays empty and no row is selected.
			if ( null == this.explorerBar )
				return;
			
			foreach ( UltraExplorerBarGroup group in this.explorerBar.Groups )
			{
				ListViewItem item = new ListViewItem( group.Text );
				item.Checked = group.Visible;
				item.Tag = group;
				this.lvGroups.Items.Add( item );
			}

			// Selecting the first row gives the move buttons a row to act on.
			if ( this.lvGroups.Items.Count > 0 )
				this.lvGroups.Items[0].Selected = true;
		}

		/// <summary>
		/// Runs through BeginInvoke after a rejected check change.
		/// </summary>
		private void ResetItemCheckedState( )
		{
			this.lvGroups.Items[ this.itemIndexToReset ].Checked = this.itemCheckStateResetValue;
		}

		private void SetButtonsEnabledStatus( )
		{
			// With no selection both move buttons are disabled. Otherwise Up needs a row above and
			// Down a row below: with 3 rows and the selection at 2, Up is enabled and Down is not.
			if ( this.lvGroups.SelectedItems.Count < 1 )
			{
				this.cmdMoveUp.Enabled = this.cmdMoveDown.Enabled = false;
				return;
			}

			this.cmdMoveUp.Enabled = this.lvGroups.SelectedIndices[0] > 0;
			this.cmdMoveDown.Enabled = this.lvGroups.SelectedIndices[0] < ( this.lvGroups.Items.Count - 1 );
		}
	}
}
