using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Shared;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinEditors.UltraWinCalc
{	
	#region EmbeddableCalcDropDownUIElement

    /// <summary>
    /// Adds no behavior of its own; it gives the calculator dropdown a distinct element type that
    /// can be found by type.
    /// </summary>
    public class EmbeddableCalcDropDownUIElement : Infragistics.Win.EditorWithTextAndDropDownUIElementBase 
	{
		/// <summary>
		/// Constructor
		/// </summary>
        /// <param name="parentElement">The parent element of this element</param>
        /// <param name="owner">The owner of this element</param>
        /// <param name="editor">The editor referencing the owner</param>
        /// <param name="ownerContext">A context in this owner to be passed to the GetValue and SetValue methods of the owner.</param>
        /// <param name="includeEditElements">Whether we should add the EditElement elements.</param>
        /// <param name="reserveSpaceForEditElements">Whether to reserve space for the edit elements even if they are not part of the element</param>
        /// <param name="drawOuterBorders">Whether the border of this element should fall on the ClientRect or 
		/// it should be shrunk in.</param>
        /// <param name="isToolTip">Whether this element belongs to a tool tip.</param>
        public EmbeddableCalcDropDownUIElement( UIElement parentElement, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, 
			object ownerContext, bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip ) 
			: base( parentElement, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip )
		{
            
		}
		
	}
	
	#endregion
}
