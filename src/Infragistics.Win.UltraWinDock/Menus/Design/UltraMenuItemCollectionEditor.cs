#region Using directives
using System;
using System.ComponentModel;
using System.ComponentModel.Design;

using System.Windows.Forms;
using System.Drawing.Design;
using Infragistics.Shared;
#endregion  // Using directives

namespace Infragistics.Win.UltraWinDock.Menus.Design
{
    /// <summary>
    /// Provides a user interface for editing a System.Windows.Forms.Menu.MenuItemCollection.
    /// </summary>    
    public class UltraMenuItemCollectionEditor : System.ComponentModel.Design.CollectionEditor
	{
		     
        /// <summary>
        /// Holds the form from the last CreateCollectionForm call, so EditValue can tell whether
        /// this editor is already showing it.
        /// </summary>
        private System.ComponentModel.Design.CollectionEditor.CollectionForm internalCollectionEditor = null;		
		
        #region Constructor
        /// <summary>
        ///  Default constructor.
        /// </summary>        
        public UltraMenuItemCollectionEditor() : base( typeof(Menu.MenuItemCollection) )
        {			
        }
        #endregion  // Constructor

        #region Base class overrides
		/// <summary>
		/// Return the type of item accepted by the given collection.
		/// </summary>
		/// <returns>The type of item accepted by the given collection.</returns>			
		protected override Type CreateCollectionItemType() 
		{
			// New items added in the designer are always UltraMenuItem instances, whatever the
			// collection declares.
			return typeof(UltraMenuItem);
		}					
		#endregion

		#region EditValue
		/// <summary>
		/// It will create a new instance of this editor if there are other open instances of it.
		/// </summary>        
		/// <returns>The modified value</returns>
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // The base editor reuses one collection form per editor instance. A second edit while
            // that form is visible gets a fresh editor, so the open dialog is left alone.
            if (
                internalCollectionEditor != null && 
                internalCollectionEditor.Visible
                )
            {
                UltraMenuItemCollectionEditor multipleInstances = new UltraMenuItemCollectionEditor();
                return multipleInstances.EditValue(context, provider, value);
            }
            else
            {
                return base.EditValue(context, provider, value);
            }
        }
		#endregion

		#region CreateCollectionForm
        /// <summary>
        /// Creates the collection form and keeps a reference to it.
        /// </summary>
        /// <returns>A new instance of the collection form</returns>        
        protected override CollectionForm CreateCollectionForm()
        {
            // Keep the form so EditValue can check its Visible state on later calls.
            internalCollectionEditor = base.CreateCollectionForm();
		    return internalCollectionEditor;		
        }		
		#endregion
   
      }
} // Infragistics.Win.UltraWinDock.Menus.Design
