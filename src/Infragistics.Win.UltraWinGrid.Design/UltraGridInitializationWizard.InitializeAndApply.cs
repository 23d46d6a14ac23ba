/*
 * A wizard form that copies settings from an UltraGrid, its DisplayLayout and the layout's
 * Override into controls on seven tab pages, then writes the edited values back when Finish is
 * clicked. InitializeWizard has to run before ApplyChanges, because it stores the grid that
 * ApplyChanges reads. Enum properties become combo boxes holding every member of the enum. Int
 * properties go to NumericUpDowns. DefaultableBoolean and TipStyle values become three-state check
 * boxes, where Indeterminate stands for Default. ApplyChanges clones the layout first and restores
 * it if any property set throws. Back and Next move the selected tab and refresh the title, the
 * window caption and the button state.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Drawing.Design;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	public partial class UltraGridInitializationWizard : System.Windows.Forms.Form
	{
		private void TabChanged()
		{
			// With no tab selected, the title is empty rather than throwing on a null tab.
			labelTitle.Text = tabControl1.SelectedTab == null ? String.Empty : tabControl1.SelectedTab.Text;

			// The step caption gets a 1-based step number and the total, so SelectedIndex 2 out of
			// 7 tabs gives the arguments 3 and 7.
			string format = Infragistics.Shared.SR.GetString( "SetupWizardStepCaption" );
			this.Text = string.Format( format, tabControl1.SelectedIndex + 1, tabControl1.TabCount);
            
			// The buttons are re-evaluated after every tab move so Back and Next can never push
			// the index past either end.
			UpdateButtonEnabledState( );
		}
	
		internal void InitializeWizard( UltraGrid grid )
		{
			InitializeControls( grid );
		}	

		/// <summary>
		/// Each control is loaded from the grid's current value, so the wizard opens showing the
		/// existing configuration. The null check comes first because every later line dereferences
		/// the grid.
		/// </summary>
		private void InitializeControls( UltraGrid grid )
		{
			if ( grid == null )
			{
				throw new ArgumentNullException( );
			}

			// Kept in a field because ApplyChanges writes back to this same instance.
			this.grid = grid;
			UltraGridLayout displayLayout = grid.DisplayLayout;
			UltraGridOverride layoutOverride = displayLayout.Override;

			// General tab
			//
			this.textBoxCaption.Text			= grid.Text;
			this.textBoxNullText.Text			= layoutOverride.NullText;
			this.textBoxAddNewBoxPrompt.Text	= displayLayout.AddNewBox.Prompt;
			this.textBoxGroupByBoxPrompt.Text	= displayLayout.GroupByBox.Prompt;

			// Any ViewStyle other than SingleBand shows as multi-band, and ApplyChanges can only
			// write one of these two values back.
			switch ( displayLayout.ViewStyle )
			{
				case ViewStyle.SingleBand :
					this.radioButtonViewStyleSingle.Checked = true;
					break;
				case ViewStyle.MultiBand :
				default :
					this.radioButtonViewStyleMulti.Checked = true;
					break;
			}

			// Any value other than Horizontal or Vertical falls through to the group-by radio
			// button.
			switch ( displayLayout.ViewStyleBand )
			{
				case ViewStyleBand.Horizontal :
					this.radioButtonVSBHorizontal.Checked = true;
					break;
				case ViewStyleBand.Vertical :
					this.radioButtonVSBVertical.Checked = true;
					break;
				case ViewStyleBand.OutlookGroupBy :
				default :
					this.radioButtonVSBGroupBy.Checked = true;
					break;
			}

			// Values outside the control's range fall back to its Minimum inside InitializeUpDown
			// instead of failing the whole load.
			this.InitializeUpDown( this.upDownInterBandSpacing,
				displayLayout.InterBandSpacing );

			this.InitializeUpDown( this.upDownMaxRowScrollRegions,
				displayLayout.MaxRowScrollRegions );

			this.InitializeUpDown( this.upDownMaxColScrollRegions,
				displayLayout.MaxColScrollRegions );

			this.InitializeUpDown( this.upDownRowSpacingAfter,
				layoutOverride.RowSpacingAfter );

			this.InitializeUpDown( this.upDownRowSpacingBefore,
				layoutOverride.RowSpacingBefore );

			this.InitializeUpDown( this.upDownRowSizingAutoMaxLines,
				layoutOverride.RowSizingAutoMaxLines );

			this.InitializeUpDown( this.upDownMaxSelectedCells,
				layoutOverride.MaxSelectedCells );

			this.InitializeUpDown( this.upDownCellSpacing,
				layoutOverride.CellSpacing );

			this.InitializeUpDown( this.upDownCellPadding,
				layoutOverride.CellPadding );

			this.InitializeUpDown( this.upDownGroupByRowPadding,
				layoutOverride.GroupByRowPadding );

			this.InitializeUpDown( this.upDownMaxSelectedRows,
				layoutOverride.MaxSelectedRows );

			this.InitializeUpDown( this.upDownDefaultRowHeight,
				layoutOverride.DefaultRowHeight );

			this.InitializeUpDown( this.upDownDefaultColWidth,
				layoutOverride.DefaultColWidth );

			// Each combo is refilled with all names of the property's enum type, and the current
			// value is selected.
			this.InitializeCombo( this.comboBoxTabNavigation,
				displayLayout.TabNavigation );

			this.InitializeCombo( this.comboBoxUpdateMode,
				grid.UpdateMode );

			this.InitializeCombo( this.comboBoxRowSizingArea,
				layoutOverride.RowSizingArea );

			this.InitializeCombo( this.comboBoxRowSizing,
				layoutOverride.RowSizing );

			this.InitializeCombo( this.comboBoxAddNewBoxStyle,
				displayLayout.AddNewBox.Style );

			this.InitializeCombo( this.comboBoxHeaderClickAction,
				layoutOverride.HeaderClickAction );

			this.InitializeCombo( this.comboBoxAllowColSwapping,
				layoutOverride.AllowColSwapping );

			this.InitializeCombo( this.comboBoxAllowColSizing,
				layoutOverride.AllowColSizing );

			this.InitializeCombo( this.comboBoxAllowColumnMoving,
				layoutOverride.AllowColMoving );

			this.InitializeCombo( this.comboBoxSelectTypeGroupByRow,
				layoutOverride.SelectTypeGroupByRow );

			this.InitializeCombo( this.comboBoxSelectTypeRow,
				layoutOverride.SelectTypeRow );

			this.InitializeCombo( this.comboBoxSelectTypeColumn,
				layoutOverride.SelectTypeCol );

			this.InitializeCombo( this.comboBoxSelectTypeCell,
				layoutOverride.SelectTypeCell );

			this.InitializeCombo( this.comboBoxShowGroupByBandLabels,
				displayLayout.GroupByBox.ShowBandLabels );

			this.InitializeCombo( this.comboBoxCellClickAction,
				layoutOverride.CellClickAction );

			this.InitializeCombo( this.comboBoxAllowGroupSwapping,
				layoutOverride.AllowGroupSwapping );

			this.InitializeCombo( this.comboBoxAllowGroupMoving,
				layoutOverride.AllowGroupMoving );

			// The mask combo is edited as free text rather than through its item list.
			this.comboBoxGroupByColumnsDescMask.Text = layoutOverride.GroupByRowDescriptionMask;
			this.checkBoxEnableAlphaBlending.Checked = grid.AlphaBlendEnabled;
			this.checkBoxFlatMode.Checked			 = grid.FlatMode;

			// The check box means shown, so it holds the inverse of Hidden; ApplyChanges inverts
			// it again.
			this.checkBoxAddNewBox.Checked = ! displayLayout.AddNewBox.Hidden;

			// Display tab
			//
			this.InitializeDefaultBoolCheckBox( this.checkBoxRowSelectors, 
				layoutOverride.RowSelectors );

			// Behavior tab
			//
			this.InitializeDefaultBoolCheckBox( this.checkBoxAllowUpdate, 
				layoutOverride.AllowUpdate );

			this.InitializeDefaultBoolCheckBox( this.checkBoxAllowDelete, 
				layoutOverride.AllowDelete );

			this.InitializeCombo( this.comboAddNew, 
				layoutOverride.AllowAddNew); 

			this.InitializeTipStyleCheckBox( this.checkBoxTipStyleRowConnector, 
				layoutOverride.TipStyleRowConnector );

			this.InitializeTipStyleCheckBox( this.checkBoxTipStyleScroll, 
				layoutOverride.TipStyleScroll );

			this.InitializeTipStyleCheckBox( this.checkBoxTipStyleCell, 
				layoutOverride.TipStyleCell );

			// Group By tab
			//
			this.InitializeDefaultBoolCheckBox( this.checkBoxGroupByColumnsHidden, 
				layoutOverride.GroupByColumnsHidden );

			// Extra tab
			//
			this.InitializeDefaultBoolCheckBox( this.checkBoxCellMultiline, 
				layoutOverride.CellMultiLine );

			// The Back and Next state is synced for the tab selected at load time.
			this.UpdateButtonEnabledState( );

			// The add-new prompt and style controls are enabled or disabled to match the check box
			// loaded above.
			this.UpdateAddNewEnabledState();
		}

		/// <summary>
		/// Items are added as boxed enum values, not strings, so ApplyChanges can unbox
		/// SelectedItem straight back to the enum type. A null combo is silently skipped.
		/// </summary>
		private void InitializeCombo( ComboBox cbo, Enum defaultEnum )
		{
			if ( cbo == null )
				return;

			// defaultEnum must not be null; its runtime type decides which enum is listed.
			Type type = defaultEnum.GetType( );

			// Clearing resets SelectedIndex to -1, so if no member equals defaultEnum the combo
			// stays unselected and SelectedItem is null.
			cbo.Items.Clear( );

			string[] enumNames = Enum.GetNames( type );

			object enumValue;
			int addIndex;

			foreach( string strEnum in enumNames )
			{
				// When two names share a value, both are added and both match; the later one wins
				// because SelectedIndex is overwritten.
				enumValue = Enum.Parse( type, strEnum );

				addIndex = cbo.Items.Add( enumValue );

				// Equals matches both the enum type and the value, so only a member of the same
				// enum can be selected.
				if ( defaultEnum.Equals( enumValue ) )
				{
					cbo.SelectedIndex = addIndex;
				}
			}
		}

		private void InitializeUpDown( NumericUpDown upDown, int initialValue )
		{
			if ( upDown == null )
			{
				throw new ArgumentNullException( );
			}

			// try/catch is put in to cover the case whre the inital value might be
			// outside of the upDowns range.
			//
			try
			{
				// NumericUpDown throws when the value lies outside Minimum..Maximum. For example,
				// 500 against a Maximum of 100 ends up at Minimum, and so does a value below
				// Minimum.
				upDown.Value = initialValue;
			}
			catch ( Exception )
			{
				upDown.Value = upDown.Minimum;
			}
		}

		/// <summary>
		/// Default maps to Indeterminate, Hide to Unchecked and Show to Checked; any other value
		/// leaves the box as it was.
		/// </summary>
		private void InitializeTipStyleCheckBox( CheckBox checkBox, TipStyle initialValue )
		{
			if ( checkBox == null )
			{
				throw new ArgumentNullException( );
			}

			switch ( initialValue )
			{
				case TipStyle.Default :
					checkBox.CheckState = CheckState.Indeterminate;
					break;
				case TipStyle.Hide :
					checkBox.CheckState = CheckState.Unchecked;
					break;
				case TipStyle.Show :
					checkBox.CheckState = CheckState.Checked;
					break;
			}
		}

		/// <summary>
		/// This is the inverse of InitializeTipStyleCheckBox, so a value round-trips unchanged. A
		/// null box reads as Default.
		/// </summary>
		private TipStyle CheckBoxToTipStyle( CheckBox checkBox )
		{
			if ( checkBox == null )
			{
				return TipStyle.Default;
			}

			switch ( checkBox.CheckState )
			{
				case CheckState.Indeterminate :
					return TipStyle.Default;
				case CheckState.Unchecked :
					return TipStyle.Hide;
				case CheckState.Checked :
					return TipStyle.Show;
			}

			// Returned for any CheckState outside the three named ones.
			return TipStyle.Default;
		}

		/// <summary>
		/// Default maps to Indeterminate, False to Unchecked and True to Checked; any other value
		/// leaves the box untouched.
		/// </summary>
		private void InitializeDefaultBoolCheckBox( CheckBox checkBox, DefaultableBoolean initialValue )
		{
			if ( checkBox == null )
			{
				throw new ArgumentNullException( );
			}

			switch ( initialValue )
			{
				case DefaultableBoolean.Default :
					checkBox.CheckState = CheckState.Indeterminate;
					break;
				case DefaultableBoolean.False :
					checkBox.CheckState = CheckState.Unchecked;
					break;
				case DefaultableBoolean.True :
					checkBox.CheckState = CheckState.Checked;
					break;
			}
		}

		/// <summary>
		/// This is the inverse of InitializeDefaultBoolCheckBox, so an Indeterminate box writes
		/// Default back and the setting keeps inheriting.
		/// </summary>
		private DefaultableBoolean CheckBoxToDefaultableBoolean( CheckBox checkBox )
		{
			if ( checkBox == null )
			{
				return DefaultableBoolean.Default;
			}

			switch ( checkBox.CheckState )
			{
				case CheckState.Indeterminate :
					return DefaultableBoolean.Default;
				case CheckState.Unchecked :
					return DefaultableBoolean.False;
				case CheckState.Checked :
					return DefaultableBoolean.True;
			}

			return DefaultableBoolean.Default;
		}

		/// <summary>
		/// Writes every control back in the same grouping used by InitializeControls. Any exception
		/// rolls the layout back and is swallowed, so callers never see a failure.
		/// </summary>
		private void ApplyChanges( )
		{
			UltraGrid ultraGrid = this.grid;
			UltraGridLayout displayLayout = this.grid.DisplayLayout;
			UltraGridOverride layoutOverride = displayLayout.Override;

			// We'll clone the layout in case there is an error with one of the
			// property sets, in which case we'll reset the layout back to it's
			// original state.
			//
			UltraGridLayout clonedLayout = displayLayout.Clone( );

			// BeginUpdate pairs with EndUpdate in the finally block, so the grid resumes updating
			// even after a failed set.
			ultraGrid.BeginUpdate( );

			try
			{
				// General
				//
				ultraGrid.Text							= this.textBoxCaption.Text;
				layoutOverride.NullText					= this.textBoxNullText.Text;
				displayLayout.AddNewBox.Prompt			= this.textBoxAddNewBoxPrompt.Text;
				displayLayout.GroupByBox.Prompt			= this.textBoxGroupByBoxPrompt.Text;
				// Only the two view styles offered by the radio buttons can be written.
				displayLayout.ViewStyle					= this.radioButtonViewStyleSingle.Checked ? ViewStyle.SingleBand : ViewStyle.MultiBand;

				// If none of the three buttons is checked, ViewStyleBand keeps its current value.
				if ( this.radioButtonVSBGroupBy.Checked )
				{
					displayLayout.ViewStyleBand = ViewStyleBand.OutlookGroupBy;
				}
				else if ( this.radioButtonVSBHorizontal.Checked )
				{
					displayLayout.ViewStyleBand = ViewStyleBand.Horizontal;
				}
				else if ( this.radioButtonVSBVertical.Checked )
				{
					displayLayout.ViewStyleBand = ViewStyleBand.Vertical;
				}

				// Decimal values are truncated by the int cast, so 2.9 would become 2.
				displayLayout.InterBandSpacing			= (int)this.upDownInterBandSpacing.Value;
				displayLayout.MaxRowScrollRegions		= (int)this.upDownMaxRowScrollRegions.Value;
				displayLayout.MaxColScrollRegions		= (int)this.upDownMaxColScrollRegions.Value;
				layoutOverride.RowSpacingAfter			= (int)this.upDownRowSpacingAfter.Value;
				layoutOverride.RowSpacingBefore			= (int)this.upDownRowSpacingBefore.Value;
				layoutOverride.RowSizingAutoMaxLines	= (int)this.upDownRowSizingAutoMaxLines.Value;
				layoutOverride.MaxSelectedCells			= (int)this.upDownMaxSelectedCells.Value;
				layoutOverride.CellSpacing				= (int)this.upDownCellSpacing.Value;
				layoutOverride.CellPadding				= (int)this.upDownCellPadding.Value;
				layoutOverride.GroupByRowPadding		= (int)this.upDownGroupByRowPadding.Value;
				layoutOverride.MaxSelectedRows			= (int)this.upDownMaxSelectedRows.Value;
				layoutOverride.DefaultRowHeight			= (int)this.upDownDefaultRowHeight.Value;
				layoutOverride.DefaultColWidth			= (int)this.upDownDefaultColWidth.Value;
				// Unboxing SelectedItem throws when a combo has no selection (null) or holds
				// another type. The catch below then restores the layout.
				displayLayout.TabNavigation				= (TabNavigation)this.comboBoxTabNavigation.SelectedItem;
				ultraGrid.UpdateMode					= (UpdateMode)this.comboBoxUpdateMode.SelectedItem;
				layoutOverride.RowSizingArea			= (RowSizingArea)this.comboBoxRowSizingArea.SelectedItem;
				layoutOverride.RowSizing				= (RowSizing)this.comboBoxRowSizing.SelectedItem;
				displayLayout.AddNewBox.Style			= (AddNewBoxStyle)this.comboBoxAddNewBoxStyle.SelectedItem;
				layoutOverride.HeaderClickAction		= (HeaderClickAction)this.comboBoxHeaderClickAction.SelectedItem;
				layoutOverride.AllowColSwapping			= (AllowColSwapping)this.comboBoxAllowColSwapping.SelectedItem;
				layoutOverride.AllowColSizing			= (AllowColSizing)this.comboBoxAllowColSizing.SelectedItem;
				layoutOverride.AllowColMoving			= (AllowColMoving)this.comboBoxAllowColumnMoving.SelectedItem;
				layoutOverride.SelectTypeGroupByRow		= (SelectType)this.comboBoxSelectTypeGroupByRow.SelectedItem;
				layoutOverride.SelectTypeRow			= (SelectType)this.comboBoxSelectTypeRow.SelectedItem;
				layoutOverride.SelectTypeCol			= (SelectType)this.comboBoxSelectTypeColumn.SelectedItem;
				layoutOverride.SelectTypeCell			= (SelectType)this.comboBoxSelectTypeCell.SelectedItem;
				displayLayout.GroupByBox.ShowBandLabels	= (ShowBandLabels)this.comboBoxShowGroupByBandLabels.SelectedItem;
				layoutOverride.CellClickAction			= (CellClickAction)this.comboBoxCellClickAction.SelectedItem;
				layoutOverride.AllowGroupSwapping		= (AllowGroupSwapping)this.comboBoxAllowGroupSwapping.SelectedItem;
				layoutOverride.AllowGroupMoving			= (AllowGroupMoving)this.comboBoxAllowGroupMoving.SelectedItem;

				layoutOverride.GroupByRowDescriptionMask = this.comboBoxGroupByColumnsDescMask.Text;
				ultraGrid.AlphaBlendEnabled				= this.checkBoxEnableAlphaBlending.Checked;
				ultraGrid.FlatMode						= this.checkBoxFlatMode.Checked;
				// The check box means shown, so its value is inverted into Hidden.
				displayLayout.AddNewBox.Hidden			= ! this.checkBoxAddNewBox.Checked;

				// Display
				//
				layoutOverride.RowSelectors				= this.CheckBoxToDefaultableBoolean( this.checkBoxRowSelectors );

				// Behavior
				//
				layoutOverride.AllowUpdate				= this.CheckBoxToDefaultableBoolean( this.checkBoxAllowUpdate );
				layoutOverride.AllowDelete				= this.CheckBoxToDefaultableBoolean( this.checkBoxAllowDelete );
				// AllowAddNew comes from a combo rather than a check box, unlike the other
				// Behavior settings.
				layoutOverride.AllowAddNew				= (AllowAddNew)this.comboAddNew.SelectedItem;
				layoutOverride.TipStyleRowConnector		= this.CheckBoxToTipStyle( this.checkBoxTipStyleRowConnector );
				layoutOverride.TipStyleScroll			= this.CheckBoxToTipStyle( this.checkBoxTipStyleScroll );
				layoutOverride.TipStyleCell				= this.CheckBoxToTipStyle( this.checkBoxTipStyleCell );

				// Group By
				//
				layoutOverride.GroupByColumnsHidden		= this.CheckBoxToDefaultableBoolean( this.checkBoxGroupByColumnsHidden );

				// Extra
				//
				layoutOverride.CellMultiLine			= this.CheckBoxToDefaultableBoolean( this.checkBoxCellMultiline );
			}
			catch
			{
				// catch any exceptions in case we need to reset the layout back to
				// it's prior state
				if ( clonedLayout != null )
				{
					// Reset clears the partly applied values before CopyFrom restores the clone,
					// so no new setting survives alongside the old ones.
					displayLayout.Reset( );
					displayLayout.CopyFrom( clonedLayout );
				}
			}
			finally
			{
				// EndUpdate runs on success and failure alike, to balance BeginUpdate.
				ultraGrid.EndUpdate( );
			}
		}

		/// <summary>
		/// Index -1 means no tab is selected, so both buttons are disabled. Otherwise Back is off
		/// on the first page and Next is off at index 6, the seventh and last page added in the
		/// Load handler.
		/// </summary>
		private void UpdateButtonEnabledState( )
		{
			int tabIndex = this.tabControl1.SelectedIndex;

			if ( tabIndex == -1 )
			{
				this.buttonBack.Enabled = false;
				this.buttonNext.Enabled = false;
				return;
			}

			this.buttonBack.Enabled = ( tabIndex != 0 );
			this.buttonNext.Enabled = ( tabIndex != 6 );
		}

		/// <summary>
		/// The prompt and style controls only matter when the add-new box is shown, so they follow
		/// the check box.
		/// </summary>
		private void UpdateAddNewEnabledState()
		{
			bool check = this.checkBoxAddNewBox.Checked;
	
			// enable/disable the labels
			//
			this.labelAddNewBoxPrompt.Enabled = check;
			this.labelAddNewBoxStyle.Enabled = check;
		
			// enable/disable the actual controls
			//
			this.comboBoxAddNewBoxStyle.Enabled = check;
			this.textBoxAddNewBoxPrompt.Enabled = check;
		}

		/// <summary>
		/// The tab pages are rebuilt in a fixed order of seven, which UpdateButtonEnabledState
		/// relies on for its last index of 6.
		/// </summary>
		private void UltraGridInitializationWizard_Load(object sender, System.EventArgs e)
		{
			this.tabControl1.TabPages.Clear( );
			this.tabControl1.TabPages.AddRange( new TabPage[] { tabPage1, tabPage2, tabPage3, tabPage4, tabPage5, tabPage6, tabPage7 } );
			this.tabControl1.SelectedIndex = 0;
			this.UpdateButtonEnabledState( );
			// This sets the title directly; the window caption is only set by TabChanged.
			this.labelTitle.Text = tabControl1.SelectedTab == null ? String.Empty : tabControl1.SelectedTab.Text;

			try
			{
				// The resource name is looked up relative to the form type's namespace. A missing
				// resource gives null and leaves that image unset.
				Stream stream = this.GetType( ).Module.Assembly.GetManifestResourceStream( this.GetType( ), "UltraWinGridScreen.jpg" );
				if ( stream != null )
					this.panelMain.BackgroundImage = Image.FromStream( stream );

				// The stream variable is reused for the second resource.
				stream = this.GetType( ).Module.Assembly.GetManifestResourceStream( this.GetType( ), "UltraWinGridText.png" );
				if ( stream != null )
					this.pictureBoxControlName.Image = Image.FromStream( stream );
			}
			catch
			{
			}
		}



		/// <summary>
		/// Finish applies the changes and then closes, and it closes even if ApplyChanges rolled
		/// the layout back.
		/// </summary>
		private void buttonFinish_Click(object sender, System.EventArgs e)
		{
			this.ApplyChanges( );
			this.Close( );
		}


		private void buttonBack_Click(object sender, System.EventArgs e)
		{
			// Back is disabled on the first page, which keeps this decrement from going below
			// zero.
			this.tabControl1.SelectedIndex--;
			this.TabChanged( );
		}

		private void buttonNext_Click(object sender, System.EventArgs e)
		{
			// Next is disabled at index 6, which keeps this increment within the seven pages.
			this.tabControl1.SelectedIndex++;
			this.TabChanged( );
		}

		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			// Cancel closes without calling ApplyChanges, so the grid keeps its original settings.
			this.Close( );
		}

		private void tabControl1_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			// Covers tab changes made by clicking tab headers directly, not only through Back and
			// Next.
			this.TabChanged( );
		}

		private void checkBoxAddNewBox_CheckedChanged(object sender, System.EventArgs e)
		{
			// Keeps the dependent add-new controls in step with each toggle of the check box.
			this.UpdateAddNewEnabledState();
		}

		private void upDownMaxColScrollRegions_ValueChanged(object sender, System.EventArgs e)
		{
		}
	}
}
