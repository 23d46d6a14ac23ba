using System;
using System.Drawing.Design;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid.Design.Finder
{
    /// <summary>
    /// Event arguments for the finder control.
    /// </summary>
    public class FinderControlEventArgs : EventArgs
    {
        /// <summary>
        /// Default constructor
        /// </summary>
        public FinderControlEventArgs()
        {
            // False means no search has reached the end of the text yet.
            this.searched = false;
        }

        /// <summary>
        /// Initialize the class
        /// </summary>
        /// <param name="searched">Whether any searches have been done on the text prior</param>
        public FinderControlEventArgs(bool searched)
        {
            this.searched = searched;
        }

        /// <summary>
        /// Determine if any searches have been done on the text prior - a "find previous"
        /// search having ocurred would be an example
        /// </summary>
        public bool SearchesHaveHitEnd
        {
            get
            {
                return this.searched;
            }
        }

        private bool searched;
    }

    /// <summary>
    /// Event delegate for the finder control
    /// </summary>
    public delegate void FinderControlEventHandler( object sender, FinderControlEventArgs e );
}
