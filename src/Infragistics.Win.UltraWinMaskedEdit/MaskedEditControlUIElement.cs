/*
 * Acts as the root UI element of the masked edit control, drawing no border of its own and holding
 * one embeddable mask editor element as its only child. That child is created the first time child
 * elements are positioned, put straight into edit mode and cached. On every later layout pass it
 * is only resized to the inner rectangle. Appearance and context both come from the owning
 * control.
 */
#region Using directives

using System;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinMaskedEdit;

#endregion

namespace Infragistics.Win.UltraWinMaskedEdit
{
    #region MaskedEditControlUIElement Class

    /// <summary>
    /// The main UI element of the masked edit control.
    /// </summary>
    public class MaskedEditControlUIElement : ControlUIElementBase
    {
        /// <summary>
        /// Null until the first PositionChildElements call, then reused so the editor enters edit
        /// mode only once.
        /// </summary>
        EditorWithMaskEmbeddableUIElement editorWithMaskEmbeddableElement = null;

        internal MaskedEditControlUIElement(UltraMaskedEdit maskedEdit)
            : base(maskedEdit, maskedEdit)
        {
            base.PrimaryContext = maskedEdit;
        }

        internal UltraMaskedEdit MaskedEdit
        {
            get { return (UltraMaskedEdit)this.PrimaryContext; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            this.MaskedEdit.ResolveAppearance(ref appData, ref requestedProps);
        }

		public override Infragistics.Win.UIElementBorderStyle BorderStyle 
		{ 
			get 
			{
				return Infragistics.Win.UIElementBorderStyle.None; 
			} 
		}

        public override Rectangle Rect
        {
            get
            {
                return this.rectValue;
            }
            set
            {
                base.Rect = value;
                // Verifying children after a bounds change lets the embedded editor's rectangle
                // follow the new size.
                this.VerifyChildElements(this.ControlElement, false);
            }
        }

        protected override void PositionChildElements()
        {
            // Clearing first and re-adding the single cached child keeps repeated layout passes
            // from stacking duplicates.
            this.ChildElements.Clear();

            if (null == this.editorWithMaskEmbeddableElement)
            {
                this.editorWithMaskEmbeddableElement = (EditorWithMaskEmbeddableUIElement)this.MaskedEdit.MaskEditor.GetEmbeddableElement(
					this, 
					this.MaskedEdit.EditorOwnerInfo, 
					this.MaskedEdit, 
					true, 
					true, 
					true, 
					this.editorWithMaskEmbeddableElement);

                this.MaskedEdit.MaskEditor.EnterEditMode(this.editorWithMaskEmbeddableElement);
            }

			this.editorWithMaskEmbeddableElement.Rect = this.RectInsideBorders;
            this.ChildElements.Add(this.editorWithMaskEmbeddableElement);
        }

        protected override bool ClipChildren
        {
            get
            {
                return true;
            }
        }
        
		protected override Rectangle ClipRectChildren
        {
            get
            {
                return this.RectInsideBorders;
            }
        }

		internal Rectangle InternalClipRectChildren
		{
			get
			{
				return this.ClipRectChildren;
			}
		}

    
        /// <summary>
        /// Returning false declines every key action at this level.
        /// </summary>
        protected override bool PerformKeyAction(Enum actionCode, bool shift, bool control)
        {
            return false;
        }
    }
    #endregion // MaskedEditControlUIElement Class
}
