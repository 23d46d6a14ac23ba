/*
 * Drives a five-page wizard that copies or resets categories of grid layout properties among the
 * grid's display layout, a layout file and the grid's named Layouts collection. Back and Next move
 * through the tab pages by index, but the reset option skips the destination page. Nearly every
 * control change ends in UpdateEnabledStates, which recomputes Back, Next and Finish for the
 * current page. GetPropertyCategories turns the all-categories check box or the checked list into
 * one flag value, which both the summary text and UpdateLayout use. Finish calls UpdateLayout,
 * which loads the source, resets or copies, and writes the destination; the form closes with OK
 * only when that returns true.
 */
using System;
using System.IO;
using System.Drawing;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

using Infragistics.Win.UltraWinGrid;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinGrid.Design 
{
    /// <summary>
    /// The Form class.
    /// </summary>
    public partial class UltraGridLayoutWizard : System.Windows.Forms.Form
    {
        #region new events
        /// <summary>
        /// Occurs when the radiobutton that determines what to do after loading data is checked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioButtonLoadSave_CheckedChanged(object sender, EventArgs e)
        {
            // The step count in the title depends on the chosen mode, so it is refreshed here
            // before the texts are set to describe the load/save option.
            this.UpdateTabTitle();
            this.textBoxNotes.Text = SR.GetString("LayoutWizardLoadSaveOptionDescription");
            this.labelPageSourceLayoutDesc.Text = SR.GetString("LayoutWizardSourceDescriptionLoadSave");
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when the radiobutton that determines what to do after loading data is checked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radioButtonReset_CheckedChanged(object sender, EventArgs e)
        {
            // Reset mode shortens the wizard to four steps, so the title is refreshed along with
            // the description texts.
            this.UpdateTabTitle();
            this.textBoxNotes.Text = SR.GetString("LayoutWizardResetOptionDescription");
            this.labelPageSourceLayoutDesc.Text = SR.GetString("LayoutWizardSourceDescriptionReset");
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when back button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonBack_Click(object sender, System.EventArgs e)
        {
            // Reset mode never visits the destination page, so Back from the final page returns to
            // the source page. With the pages ordered Start 0, Categories 1, Source 2, Destination
            // 3 and Final 4, Back goes from 4 to 2.
            if ((tabControl1.SelectedTab == tabPageFinal) && this.radioButtonReset.Checked)
            {
                tabControl1.SelectedTab = tabPageSource;
            }
            else
            {
                // This relies on Back being disabled on the start page, where the index would be
                // -1.
                this.tabControl1.SelectedTab = this.tabControl1.TabPages[this.tabControl1.SelectedIndex - 1];
            }

            this.UpdateEnabledStates();
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when next button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonNext_Click(object sender, System.EventArgs e)
        {
            // Reset mode has no destination, so Next jumps from Source (2) to Final (4).
            if ((this.tabControl1.SelectedTab == this.tabPageSource) && this.radioButtonReset.Checked)
            {
                this.tabControl1.SelectedTab = this.tabPageFinal;
            }
            else
            {
                // Next is disabled on the final page, so index + 1 stays within the five pages.
                this.tabControl1.SelectedTab = this.tabControl1.TabPages[this.tabControl1.SelectedIndex + 1];
            }

            // Each page has its own condition for Next, so enabled states are recomputed only
            // after the move.
            this.UpdateEnabledStates();

            if (this.tabControl1.SelectedTab == this.tabPageFinal)
            {
                // The summary is built when the final page is shown, so it reflects every choice
                // made on the earlier pages.
                this.UpdateSummaryTab();
            }
            else if (this.tabControl1.SelectedTab == this.tabPageCategories)
            {
                // The categories label wording depends on whether properties will be reset or
                // copied.
                if (radioButtonReset.Checked)
                    this.labelCategories.Text = SR.GetString("LayoutWizardCategoriesLabelReset");
                else
                    this.labelCategories.Text = SR.GetString("LayoutWizardCategoriesLabelLoadSave");
            }
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when finish button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonFinish_Click(object sender, System.EventArgs e)
        {
            // UpdateLayout returns false after showing an error or when the user cancels
            // overwriting a non-layout file. In that case the wizard stays open so the choices can
            // be changed.
            if (this.UpdateLayout())
            {
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when cancel button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            // Cancelling needs confirmation; answering No leaves the wizard open and unchanged.
            DialogResult rslt = MessageBox.Show(this, SR.GetString("LayoutWizardCancelMessage"), this.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
            if (rslt == DialogResult.Yes)
            {
                this.DialogResult = DialogResult.Cancel;
                this.Close();
            }
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when 'check all' button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonCheckAll_Click(object sender, System.EventArgs e)
        {
            this.UpdateCategoryCheckState(true);
        }
        #endregion

        #region new events
        /// <summary>
        /// Occurs when 'uncheck all' button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonUncheckAll_Click(object sender, System.EventArgs e)
        {
            this.UpdateCategoryCheckState(false);
        }
        #endregion

        #region methods
        /// <summary>
        /// Each SetItemChecked raises ItemCheck, which goes through checkListCategories_ItemCheck
        /// for every item. The two buttons are refreshed once after the loop.
        /// </summary>
        private void UpdateCategoryCheckState(bool newValue)
        {
            for (int index = 0;index < checkListCategories.Items.Count;index++ ) 
            {
                checkListCategories.SetItemChecked(index, newValue);
            }
            this.UpdateCheckUncheckButtonState();
        }
        #endregion

        #region methods
        /// <summary>
        /// Check All stays enabled while at least one item is unchecked and the list is not empty.
        /// Uncheck All stays enabled while at least one item is checked. Example: with 3 items all
        /// checked, Check All is off and Uncheck All is on.
        /// </summary>
        private void UpdateCheckUncheckButtonState()
        {
            int checkedCount = this.checkListCategories.CheckedItems.Count;
            int totalCount = this.checkListCategories.Items.Count;

            this.buttonCheckAll.Enabled = (checkedCount != totalCount) && (totalCount > 0);
            this.buttonUncheckAll.Enabled = (checkedCount > 0);
        }
        #endregion

        #region Utility methods

       #region HasCategorySelected
        /// <summary>
        /// This gates Next on the categories page: either the all-categories box or at least one
        /// checked item is required.
        /// </summary>
        private bool HasCategorySelected()
        {
            return (this.checkBoxCategories.Checked || this.checkListCategories.CheckedItems.Count > 0);
        }
       #endregion //HasCategorySelected

        #region Update UI states
        #region UpdateNextButtonEnabledState
        /// <summary>
        /// Sets Next from the rules of the selected page; a page not listed here leaves Next as it
        /// was.
        /// </summary>
        private void UpdateNextButtonEnabledState()
        {
            TabPage selectedTab = this.tabControl1.SelectedTab;
            if (selectedTab == this.tabPageCategories)
            {
                this.buttonNext.Enabled = this.HasCategorySelected();
            }
            else if (selectedTab == this.tabPageFinal)
            {
                this.buttonNext.Enabled = false;
            }
            else if (selectedTab == this.tabPageDestination)
            {
                // A name made only of spaces does not count, because the text is trimmed. The
                // display layout destination always allows moving on.
                if (this.radioButtonDestLayoutCollection.Checked)
                    this.buttonNext.Enabled = (this.comboBoxDestCollection.Text.Trim().Length > 0);
                else if (this.radioButtonDestFile.Checked)
                    this.buttonNext.Enabled = (this.textBoxDestFileName.Text.Trim().Length > 0);
                else
                    this.buttonNext.Enabled = true;
            }
            else if (selectedTab == this.tabPageSource)
            {
                // A collection source needs an item actually selected in the combo, since the
                // source layout must exist. A file source must load as a layout, which opens and
                // parses the file each time this runs. If no source radio is checked, Next keeps
                // its previous state.
                if (this.radioButtonSourceLayoutsCollection.Checked)
                    this.buttonNext.Enabled = (this.comboBoxSourceCollection.SelectedIndex >= 0);
                else if (this.radioButtonSourceFile.Checked)
                    this.buttonNext.Enabled = this.IsValidLayoutFile(this.textBoxSrcFileName.Text);
                else if (this.radioButtonSourceDisplayLayout.Checked)
                    this.buttonNext.Enabled = true;
            }
            else if (selectedTab == this.tabPageStart)
            {
                this.buttonNext.Enabled = true;
            }
        }
        #endregion //UpdateNextButtonEnabledState

        #region UpdateBackButtonEnabledState
        private void UpdateBackButtonEnabledState()
        {
            // Back is disabled only on the first page.
            this.buttonBack.Enabled = (this.tabControl1.SelectedTab != this.tabPageStart);
        }
        #endregion //UpdateBackButtonEnabledState
       #endregion //Update UI states

        #region control event handlers
        #region radioButtonSourceChanged
        /// <summary>
        /// The display layout cannot be both source and destination. Choosing it as the source
        /// disables that destination and, if the destination was already selected, moves the
        /// destination choice to a file.
        /// </summary>
        private void radioButtonSourceChanged(object sender, System.EventArgs e)
        {
            this.radioButtonDestDisplayLayout.Enabled = !this.radioButtonSourceDisplayLayout.Checked;
            if (this.radioButtonSourceDisplayLayout.Checked && this.radioButtonDestDisplayLayout.Checked)
                this.radioButtonDestFile.Checked = true;

            this.UpdateEnabledStates();
        }
        #endregion //radioButtonSourceChanged

        #region radioButtonDestChanged
        private void radioButtonDestChanged(object sender, System.EventArgs e)
        {
            this.UpdateEnabledStates();
        }
        #endregion //radioButtonDestChanged
       #endregion //control event handlers

       #region UpdateEnabledStates
        /// <summary>
        /// This is the common refresh after most changes; Finish is enabled only on the final page.
        /// </summary>
        private void UpdateEnabledStates()
        {
            this.UpdateBackButtonEnabledState();
            this.UpdateNextButtonEnabledState();

            if (this.tabControl1.SelectedTab == this.tabPageFinal)
                this.buttonFinish.Enabled = true;
            else
                this.buttonFinish.Enabled = false;
        }
       #endregion //UpdateEnabledStates

       #region IsValidLayoutFile
        /// <summary>
        /// A file counts as valid when it exists and UltraGridLayout.Load succeeds on it. A null or
        /// blank name returns false without touching the disk. The file is opened read-only with
        /// read sharing, the stream is closed in finally on every path, and the loaded layout is
        /// disposed after success.
        /// </summary>
        private bool IsValidLayoutFile(string filename)
        {
            if (filename == null || filename.Trim() == string.Empty)
                return false;
            if (!File.Exists(filename))
                return false;
            UltraGridLayout layout = new UltraGridLayout();
            FileStream fs = null;
            try
            {
                fs = new FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.Read);
                layout.Load(fs);
            }
            catch (Exception)
            {
                return false;
            }
            finally
            {
                if (fs != null)
                    fs.Close();
            }
            layout.Dispose();
            return true;
        }
       #endregion //IsValidLayoutFile


       #region UpdateSummaryTab
        /// <summary>
        /// Builds the read-only summary shown on the final page from the current radio, text and
        /// category choices.
        /// </summary>
        private void UpdateSummaryTab()
        {
            StringBuilder sb = new StringBuilder(100);

            if(this.radioButtonReset.Checked)
            {
                // GetPropertyCategories returns All when the check box is ticked or every list
                // item is checked, which selects the "reset all" wording.
                bool isReseteverything = (this.GetPropertyCategories() == PropertyCategories.All);

                if (this.radioButtonSourceDisplayLayout.Checked)
                {
                    if(isReseteverything)
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetAllDisplayLayout"));
                    else
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetPartialDisplayLayout"));
                }
                else if(this.radioButtonSourceFile.Checked)
                {
                    if(isReseteverything)
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetAllLayoutFile",this.textBoxSrcFileName.Text));
                    else
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetPartialLayoutFile", this.textBoxSrcFileName.Text));
                }
                else
                {
                    if(isReseteverything)
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetAllLayoutsMember", this.comboBoxSourceCollection.Text));
                    else
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetPartialLayoutsMember",this.comboBoxSourceCollection.Text));
                }

                if(!isReseteverything)
                {
                    PropertyCategories props = this.GetPropertyCategories();
                    // Appends each enum name whose bits are all contained in the selection.
                    // Example: with props = A|B, A passes because A & props == A. A combined
                    // member passes only when all of its bits are selected, and a member with
                    // value zero would pass for any selection.
                    string[] names = Enum.GetNames( typeof(PropertyCategories));
                    foreach(string name in names)
                    {
                        PropertyCategories category = (PropertyCategories)Enum.Parse( typeof(PropertyCategories), name );
                        if (( category & props) == category)
                        {
                            sb.Append("\r\n");
                            sb.Append(name);
                        }
                    }
                }

            }
            else //dealing with merge options
            {
                // The resource text is used as a format string, with the source description as the
                // first argument and the destination description as the second.
                string sourceStr = SR.GetString("LayoutWizardSummaryTabCopyFromTo");
                string copyFrom;
                if (this.radioButtonSourceDisplayLayout.Checked)
                    copyFrom = SR.GetString("LayoutWizardSummaryTabCopyDisplayLayout");
                else if (this.radioButtonSourceFile.Checked)
                    copyFrom = SR.GetString("LayoutWizardSummaryTabCopyLayoutFile",this.textBoxSrcFileName.Text);
                else
                    copyFrom = SR.GetString("LayoutWizardSummaryTabCopyLayoutMember",this.comboBoxSourceCollection.Text);

                string copyTo;
                if (this.radioButtonDestDisplayLayout.Checked)
                    copyTo = SR.GetString("LayoutWizardSummaryTabCopyDisplayLayout");
                else if (this.radioButtonDestFile.Checked)
                    copyTo = SR.GetString("LayoutWizardSummaryTabCopyLayoutFile",this.textBoxDestFileName.Text);
                else
                    copyTo = SR.GetString("LayoutWizardSummaryTabCopyLayoutMember",this.comboBoxDestCollection.Text);
                
                sb.Append(string.Format(sourceStr, copyFrom , copyTo));
                sb.Append("\r\n\r\n");

                sb.Append(SR.GetString("LayoutWizardSummaryTabCopyCategories"));
                PropertyCategories props = this.GetPropertyCategories();
                string[] names = Enum.GetNames(typeof(PropertyCategories));
                foreach (string name in names)
                {
                    PropertyCategories category = (PropertyCategories)Enum.Parse(typeof(PropertyCategories), name);
                    if ((category & props) == category)
                    {
                        sb.Append("\r\n");
                        sb.Append(name);
                    }
                }
                sb.Append("\r\n");
                
                // The merge or reset note appears only when the destination already holds a
                // layout. The display layout always does. A file does only if it loads as a
                // layout, and a collection entry does only if its name matches an existing layout.
                bool showMergeMessage = false;
                if (this.radioButtonDestDisplayLayout.Checked)
                    showMergeMessage = true;
                else if (this.radioButtonDestFile.Checked)
                    showMergeMessage = IsValidLayoutFile(this.textBoxDestFileName.Text);
                else
                    showMergeMessage = (this.GetExistingLayoutInCollection(this.comboBoxDestCollection.Text) != null);

                // A destination file that exists but is not a layout gets a separate notice
                // instead, because UpdateLayout will ask before overwriting it.
                if (showMergeMessage)
                {
                    sb.Append("\r\n");
                    if (this.radioButtonDestinationMerge.Checked)
                        sb.Append(SR.GetString("LayoutWizardSummaryTabMergeProperties"));
                    else
                        sb.Append(SR.GetString("LayoutWizardSummaryTabResetProperties"));
                }
                else if (this.radioButtonDestFile.Checked && File.Exists(this.textBoxDestFileName.Text))
                    sb.Append(SR.GetString("LayoutWizardSummaryTabDestinationFileExists"));
            }

            // The caret is placed at the start with nothing selected, so the summary shows from
            // its top without highlighted text.
            this.textBoxSummary.Text = sb.ToString();
            this.textBoxSummary.SelectionStart = 0;
            this.textBoxSummary.SelectionLength = 0;
        }
       #endregion //UpdateSummaryTab

       #region radioButtonSourceDisplayLayout_EnabledChanged
        /// <summary>
        /// Checked follows Enabled: enabling this option selects it, and disabling it clears it.
        /// </summary>
        private void radioButtonSourceDisplayLayout_EnabledChanged(object sender, System.EventArgs e)
        {
            this.radioButtonSourceDisplayLayout.Checked = this.radioButtonSourceDisplayLayout.Enabled;
        }
       #endregion //radioButtonSourceDisplayLayout_EnabledChanged

       #region UltraGridLayoutWizard_Load
        /// <summary>
        /// Rebuilds the tab pages in a fixed order. The index arithmetic in Back, Next and
        /// UpdateTabTitle depends on this order.
        /// </summary>
        private void UltraGridLayoutWizard_Load(object sender, System.EventArgs e)
        {
            this.tabControl1.TabPages.Clear();
            this.tabControl1.TabPages.AddRange(new TabPage[]{this.tabPageStart, this.tabPageCategories, this.tabPageSource, this.tabPageDestination, this.tabPageFinal});
            this.tabControl1.SelectedIndex = 0;

            this.UpdateEnabledStates();
            this.labelTitle.Text = this.tabControl1.SelectedTab == null ? string.Empty : this.tabControl1.SelectedTab.Text;
            
            try
            {
                // Images come from embedded resources. A missing resource is skipped, and any
                // exception while loading one is swallowed so the form still opens.
                Stream resStream = this.GetType().Module.Assembly.GetManifestResourceStream(this.GetType(), "UltraWinGridScreen.jpg");
                if (resStream != null)
                    this.panelMain.BackgroundImage = Image.FromStream(resStream);

                resStream = this.GetType().Module.Assembly.GetManifestResourceStream(this.GetType(), "UltraWinGridText.png");
                if (resStream != null)
                    this.pictureBoxControlName.Image = Image.FromStream(resStream);
            }
            catch { }
        }
       #endregion //UltraGridLayoutWizard_Load

       #region IsSavingAllCategories
        /// <summary>
        /// An empty list also counts as all, since 0 checked equals 0 items.
        /// </summary>
        private bool IsSavingAllCategories()
        {
            return (checkBoxCategories.Checked || checkListCategories.Items.Count == checkListCategories.CheckedItems.Count);
        }
       #endregion //IsSavingAllCategories

       #region new events
        #region comboBoxDestCollection_TextChanged
        /// <summary>
        /// Occurs when combobox text is changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxDestCollection_TextChanged(object sender, System.EventArgs e)
        {
            // Typing a destination name selects the collection option, so the typed name becomes
            // the target.
            this.radioButtonDestLayoutCollection.Checked = true;
            this.UpdateEnabledStates();
        }
        #endregion

        #region comboBoxSourceCollection_SelectedIndexChanged
        /// <summary>
        /// Occurs when source combobox is changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void comboBoxSourceCollection_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Picking a source layout selects the collection option as the source.
            this.radioButtonSourceLayoutsCollection.Checked = true;
            this.UpdateEnabledStates();
        }
        #endregion

        #region buttonSourceFile_Click
        /// <summary>
        /// Occurs when load browse button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonSourceFile_Click(object sender, System.EventArgs e)
        {
            // The dialog's result is not read here. FileDialogOk copies the chosen name when this
            // dialog is its sender.
            this.openFileDialog1.FileName = this.textBoxSrcFileName.Text;
            this.openFileDialog1.ShowDialog(this.FindForm());
        }
        #endregion

        #region buttonDestFile_Click
        /// <summary>
        /// Occurs when writing browse button is pressed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void buttonDestFile_Click(object sender, System.EventArgs e)
        {
            this.saveFileDialog1.FileName = this.textBoxDestFileName.Text;
            this.saveFileDialog1.ShowDialog(this.FindForm());
        }
        #endregion


        #region FileDialogOk
        /// <summary>
        /// Occurs when dialog is closed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void FileDialogOk(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // The sender tells which dialog closed. The matching file option is selected and its
            // text box filled before states are refreshed.
            if (sender == this.saveFileDialog1)
            {
                this.radioButtonDestFile.Checked = true;
                this.textBoxDestFileName.Text = this.saveFileDialog1.FileName;
            }
            else if (sender == this.openFileDialog1)
            {
                this.radioButtonSourceFile.Checked = true;
                this.textBoxSrcFileName.Text = this.openFileDialog1.FileName;
            }
            this.UpdateEnabledStates();
        }
        #endregion
       #endregion //new events			
        



        #region Methods

        #region GetPropertyCategories
        /// <summary>
        /// The list items are boxed PropertyCategories values, so they can be cast and ORed
        /// together. Example: checking A and B gives A|B. With no box ticked and nothing checked in
        /// a non-empty list, the result is 0.
        /// </summary>
        private PropertyCategories GetPropertyCategories()
        {
            if (this.IsSavingAllCategories()) //either with the checkbox or when list with count only
                return PropertyCategories.All;
            PropertyCategories toReturn = (PropertyCategories)0;
            foreach (object item in this.checkListCategories.CheckedItems)
            {
                toReturn |= (PropertyCategories)item;
            }
            return toReturn;
        }
        #endregion

        #region ResetLayout
        /// <summary>
        /// A null layout throws. With the merge option checked the layout is left untouched;
        /// otherwise it is fully reset.
        /// </summary>
        private void ResetLayout(UltraGridLayout layout)
        {
            if (layout == null)
                throw new ArgumentNullException();
            //if "merge" option is checked we should not reset the layout
            if (this.radioButtonDestinationMerge.Checked)
                return; 

            layout.Reset();
        }
         #endregion //ResetLayout

        #region GetExistingLayoutInCollection
        /// <summary>
        /// This is a linear scan comparing each layout's ToString() to the name with a
        /// case-sensitive, ordinal Equals. It returns the first match, or null when none matches.
        /// </summary>
        private UltraGridLayout GetExistingLayoutInCollection(string layoutName)
        {
            LayoutEnumerator enumerator = this.gridBase.Layouts.GetEnumerator();
            while (enumerator.MoveNext())
            {
                UltraGridLayout layout = enumerator.Current;
                if (layout.ToString().Equals(layoutName))
                    return layout;
            }
            return null;
        }
        #endregion

        #region GetRemainingPropertyCategories
        /// <summary>
        /// Builds the complement of currentProps over the enum members by ORing each member that
        /// shares no bit with it. Example: with members A=1, B=2 and C=4 and currentProps = A, the
        /// result is B|C. Combined members that overlap currentProps at all are left out.
        /// </summary>
        private PropertyCategories GetRemainingPropertyCategories(PropertyCategories currentProps)
        {
            PropertyCategories ret = (PropertyCategories) 0;
            Type t = typeof(PropertyCategories);
            string[] names = Enum.GetNames(t);
            foreach (string name in names)
            {
                object item = Enum.Parse(t, name);
                PropertyCategories curProp = (PropertyCategories)item;
                if ((curProp & currentProps) == (PropertyCategories)0)
                {
                    ret |= curProp;
                }
            }
            return ret;
        }
        #endregion


       #region UpdateLayout
        /// <summary>
        /// Applies the wizard's choices. In reset mode only the source changes and the method
        /// returns early. Otherwise the source is loaded and its chosen categories are copied into
        /// the destination. It returns false only after a warning or a declined overwrite.
        /// Exceptions from other failures propagate to the caller, with streams closed in finally.
        /// </summary>
        private bool UpdateLayout()
        {
            UltraGridLayout sourceLayout = null;
            UltraGridLayout destLayout = null;
            FileStream srcFs = null;
            FileStream destFs = null;

            PropertyCategories categories = this.GetPropertyCategories();
            bool resetSource = this.radioButtonReset.Checked;
            bool resetDest = this.radioButtonDestinationReset.Checked;

            try
            {
                if (this.radioButtonSourceDisplayLayout.Checked)
                {
                    sourceLayout = this.gridBase.DisplayLayout;
                    if (resetSource)
                    {
                        // The clone keeps the current values, Reset clears everything, and the
                        // categories that were not chosen are copied back. Only the chosen
                        // categories therefore end at their defaults, and there is no destination
                        // step.
                        UltraGridLayout temp = sourceLayout.Clone();
                        sourceLayout.Reset();
                        sourceLayout.CopyFrom(temp, this.GetRemainingPropertyCategories(categories));
                        temp.Dispose();
                        return true;
                    }
                }
                else if (this.radioButtonSourceFile.Checked)
                {
                    string errorMessage = string.Empty;
                    if (!File.Exists(this.textBoxSrcFileName.Text))
                    {
                        errorMessage = SR.GetString("LayoutWizardSourceFileDoesNotExist");
                    }
                    else
                    {
                        // In reset mode the source file will be rewritten, so it is opened
                        // read/write and unshared; otherwise it is opened read-only and shared.
                        if(this.radioButtonReset.Checked)
                            srcFs = File.Open(this.textBoxSrcFileName.Text, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
                        else
                            srcFs = File.Open(this.textBoxSrcFileName.Text, FileMode.Open, FileAccess.Read, FileShare.Read);

                        // This calls the stream overload, which returns the loaded layout or null.
                        sourceLayout = this.IsValidLayoutFile(srcFs);
                        if (sourceLayout == null)
                        {
                            errorMessage = SR.GetString("LayoutWizardSourceFileNotValidLayoutFile");
                        }
                        else if (resetSource)
                        {
                            UltraGridLayout temp = sourceLayout.Clone();
                            sourceLayout.Reset();
                            sourceLayout.CopyFrom(temp, this.GetRemainingPropertyCategories(categories));
                            temp.Dispose();
                            // Truncating to zero also moves the stream position to 0, so Save
                            // rewrites the file from its start.
                            srcFs.SetLength(0);
                            sourceLayout.Save(srcFs);
                            return true;
                        }
                        // Closing here frees the file, so the destination step can open the same
                        // path with FileShare.None.
                        srcFs.Close();
                        srcFs = null;
                    }
                    // After a warning the method returns false so the wizard stays open; finally
                    // still closes any stream.
                    if (errorMessage != string.Empty)
                    {
                        MessageBox.Show(this.FindForm(), errorMessage, "UltraWinGrid Layout", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                }
                else
                {
                    // Next on the source page required SelectedIndex >= 0, so an item is selected
                    // here.
                    sourceLayout = (UltraGridLayout)this.comboBoxSourceCollection.SelectedItem;
                    if (resetSource)
                    {
                        UltraGridLayout temp = sourceLayout.Clone();
                        sourceLayout.Reset();
                        sourceLayout.CopyFrom(temp, this.GetRemainingPropertyCategories(categories));
                        temp.Dispose();
                        return true;
                    }
                }


                if (this.radioButtonDestDisplayLayout.Checked)
                {
                    destLayout = this.gridBase.DisplayLayout;
                    if (resetDest)
                        destLayout.Reset();
                    // Only the chosen categories are copied, on top of either the current values
                    // or a fresh reset.
                    destLayout.CopyFrom(sourceLayout, categories);
                }
                else if (radioButtonDestFile.Checked)
                {
                    if (File.Exists(this.textBoxDestFileName.Text))
                    {
                        // An existing file is opened exclusively for read/write so it can be
                        // loaded and then rewritten in place.
                        destFs = File.Open(this.textBoxDestFileName.Text, FileMode.Open, FileAccess.ReadWrite, FileShare.None);
                        destLayout = this.IsValidLayoutFile(destFs);
                        if (destLayout == null)
                        {
                            DialogResult rslt = MessageBox.Show(this.FindForm(), SR.GetString("LayoutWizardDestinationFileNotLayoutFileMessage"), SR.GetString("LayoutWizardDestinationFileNotLayoutFileTitle"), MessageBoxButtons.OKCancel, MessageBoxIcon.Error);
                            if (rslt == DialogResult.Cancel)
                                return false;
                            // Choosing OK discards the file's content. destLayout stays null, so
                            // only the chosen categories from the source are saved below.
                            destFs.SetLength(0);
                        }
                        if (resetDest && destLayout != null)
                            destLayout.Reset();
                        // Rewinds and truncates after loading so the save rewrites the file from its start.
                        destFs.Position = 0;
                        destFs.SetLength(0);
                    }
                    else
                        destFs = File.Open(this.textBoxDestFileName.Text, FileMode.Create, FileAccess.Write, FileShare.None);

                    // An existing valid layout takes the selected categories and is saved whole;
                    // otherwise only the selected categories are written.
                    if (destLayout != null)
                    {
                        destLayout.CopyFrom(sourceLayout, categories);
                        destLayout.Save(destFs);
                    }
                    else
                        sourceLayout.Save(destFs, categories);
                    destFs.Close();
                    destFs = null;
                }
                else // layout colleciton selected
                {
                    // The selected combo item is used first. Otherwise typed text is matched by
                    // name, and when nothing matches a new layout with that name is added to the
                    // grid's Layouts.
                    if (this.comboBoxDestCollection.SelectedIndex != -1)
                        destLayout = (UltraGridLayout)this.comboBoxDestCollection.SelectedItem;
                    else
                        destLayout = this.GetExistingLayoutInCollection(this.comboBoxDestCollection.Text);

                    if (destLayout != null)
                    {
                        if (resetDest)
                            destLayout.Reset();
                    }
                    else
                        destLayout = this.gridBase.Layouts.Add(comboBoxDestCollection.Text);

                    destLayout.CopyFrom(sourceLayout, categories);
                }
            }
            finally
            {
                // Streams still open after an early return or an exception are closed here. Paths
                // that already closed a stream set its variable to null to skip this step.
                if (srcFs != null)
                    srcFs.Close();
                if (destFs != null)
                    destFs.Close();
            }
            return true;
        }
       #endregion //UpdateLayout

       #region PopulateDestLayoutCollectionCombo
        private void PopulateDestLayoutCollectionCombo()
        {
            this.PopulateLayoutCollectionCombo(this.comboBoxDestCollection);
        }
       #endregion //PopulateDestLayoutCollectionCombo

       #region PopulateSrcLayoutCollectionCombo
        private void PopulateSrcLayoutCollectionCombo()
        {
            this.PopulateLayoutCollectionCombo(this.comboBoxSourceCollection);
        }
       #endregion //PopulateSrcLayoutCollectionCombo

       #region PopulateLayoutCollectionCombo
        /// <summary>
        /// A null combo throws, and a missing grid leaves the combo unchanged. The items are the
        /// layout objects themselves, so SelectedItem casts back to UltraGridLayout. The combo
        /// shows each layout's ToString(), the same text GetExistingLayoutInCollection compares
        /// against.
        /// </summary>
        private void PopulateLayoutCollectionCombo(ComboBox cbo)
        {
            if (cbo == null)
                throw new ArgumentNullException();
            if (this.gridBase == null)
                return;
            cbo.Items.Clear();
            LayoutEnumerator enumerator = this.gridBase.Layouts.GetEnumerator();
            while (enumerator.MoveNext())
            {
                UltraGridLayout layout = enumerator.Current;
                cbo.Items.Add(layout);
            }
        }
       #endregion //PopulateLayoutCollectionCombo

       #region InitializeFileOpenDialog
        private void InitializeFileOpenDialog()
        {
        }
       #endregion //InitializeFileOpenDialog

       #region InitializeFileSaveDialog
        private void InitializeFileSaveDialog()
        {
        }
       #endregion //InitializeFileSaveDialog

       #region InitializeCategoryCheckList
        /// <summary>
        /// Adds one item per enum name except All, which the separate check box represents. Items
        /// are enum values, so GetPropertyCategories can cast them back.
        /// </summary>
        private void InitializeCategoryCheckList()
        {
            CheckedListBox checkList = this.checkListCategories;
            Type type = typeof(PropertyCategories);
            checkList.Items.Clear();
            string[] names = Enum.GetNames(type);
            foreach (string name in names)
            {
                object item = Enum.Parse(type, name);
                if ((PropertyCategories)item != PropertyCategories.All)
                    checkList.Items.Add(item);
            }
        }
       #endregion //InitializeCategoryCheckList

       #region InitializeControls
        /// <summary>
        /// The check list is filled before the button states are computed. Source display layout is
        /// checked last, after destination file, so radioButtonSourceChanged disables the display
        /// layout destination without changing the destination choice.
        /// </summary>
        private void InitializeControls()
        {
            this.PopulateDestLayoutCollectionCombo();
            this.PopulateSrcLayoutCollectionCombo();
            this.InitializeFileOpenDialog();
            this.InitializeFileSaveDialog();
            this.InitializeCategoryCheckList();
            this.UpdateCheckUncheckButtonState();
            this.radioButtonLoadSave.Checked = true;
            this.radioButtonDestFile.Checked = true;
            this.radioButtonSourceDisplayLayout.Checked = true;
        }
       #endregion //InitializeControls

       #region events
        #region checkBoxCategories_CheckedChanged
        /// <summary>
        /// The all-categories box disables the list and clears its selection. Existing checks stay,
        /// but IsSavingAllCategories then returns All regardless.
        /// </summary>
        private void checkBoxCategories_CheckedChanged(object sender, System.EventArgs e)
        {
            this.checkListCategories.Enabled = !this.checkBoxCategories.Checked;
            if (this.checkBoxCategories.Checked)
                this.checkListCategories.SelectedIndex = -1;
            this.UpdateEnabledStates();
        }
        #endregion

       #region checkListCategories_ItemCheck
        /// <summary>
        /// ItemCheck fires before the item's state changes. Applying the new state here makes
        /// CheckedItems current, so Next and the check/uncheck buttons reflect this click. The flag
        /// stops the nested ItemCheck raised by SetItemCheckState and is cleared in finally.
        /// </summary>
        private void checkListCategories_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
        {
            if (this.checkListChanging)
                return; 
            try
            {
                this.checkListChanging = true;
                this.checkListCategories.SetItemCheckState(e.Index, e.NewValue);
                this.UpdateEnabledStates();
                this.UpdateCheckUncheckButtonState();
            }
            finally
            {
                this.checkListChanging = false;
            }
        }
       #endregion //checkListCategories_ItemCheck

       #region SelectTabChanged
        private void SelectTabChanged(object sender, EventArgs e)
        {
            this.UpdateTabTitle();
        }
       #endregion //SelectTabChanged

       #region UpdateTabTitle
       /// <summary>
       /// Reset mode has four steps because the destination page is skipped. Example: in reset mode
       /// the final page (index 4) shows step 4 of 4 and the source page (index 2) shows step 3 of
       /// 4. In load/save mode the final page shows step 5 of 5.
       /// </summary>
       private void UpdateTabTitle()
       {
           if (this.tabControl1.SelectedTab != null)
           {
               int totalPagesCount = this.radioButtonReset.Checked ? 4 : 5;
               int pageIndex = this.tabControl1.SelectedIndex + 1;
               if (this.radioButtonReset.Checked && this.tabControl1.SelectedTab == this.tabPageFinal)
                   pageIndex--;

               this.labelTitle.Text = string.Format(SR.GetString("LayoutWizardStepCaption"), pageIndex, totalPagesCount);
           }
       }
       #endregion //UpdateTabTitle

       #region IsValidLayoutFile
        /// <summary>
        /// Returns the loaded layout, or null if Load throws any exception. The caller keeps
        /// ownership of the stream and must close it.
        /// </summary>
        private UltraGridLayout IsValidLayoutFile(FileStream fs)
        {
            UltraGridLayout layout = new UltraGridLayout();
            try
            {
                layout.Load(fs);
            }
            catch (Exception)
            {
                return null;
            }
            return layout;
        }
       #endregion //IsValidLayoutFile
        #endregion

        #endregion
        #endregion
    }




}
