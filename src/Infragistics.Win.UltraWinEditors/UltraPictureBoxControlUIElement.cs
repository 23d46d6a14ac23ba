using System.Drawing;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Security.Permissions;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;

namespace Infragistics.Win.UltraWinEditors
{
	/// <summary>
	/// The UI element for the <see cref="UltraPictureBox"/>.
	/// </summary>
	public class UltraPictureBoxControlUIElement : ControlUIElementBase
	{
		private EmbeddableUIElementBase imageRendererElement = null;

		/// <summary>
		/// Create a new instance of UltraPictureBoxControlUIElement.
		/// </summary>
		public UltraPictureBoxControlUIElement( UltraPictureBox pictureBox ) : base( pictureBox, pictureBox ) { }

		/// <summary>
		/// The PictureBox control that the element is representing.
		/// </summary>
		public UltraPictureBox PictureBox
		{
			get
			{
				return (UltraPictureBox)this.Control;
			}
		}

        /// <summary>
        /// Gets the child element responsible for drawing the image.
        /// </summary>
        private EmbeddableUIElementBase ImageRendererElement
        {
            get
            {
                UltraPictureBox pictureBox = this.PictureBox;

                // Passing the cached element back in lets the renderer reuse it instead of
                // building a new child on every layout pass; the result is stored so the next call
                // reuses it too.
                this.imageRendererElement = pictureBox.ImageRenderer.GetEmbeddableElement(this,
                    pictureBox.EditorOwner,
                    pictureBox,
                    true,
                    true,
                    true,
                    false,
                    this.imageRendererElement);
                return this.imageRendererElement;
            }
        }

		/// <summary>
		/// Override of UIElement method used to position the element's children.
		/// </summary>
		protected override void PositionChildElements()
		{
            Rectangle rect = this.RectInsideBorders;

            // Children are rebuilt from scratch each pass, so only the image element is ever a
            // child, sized to the area inside the borders.
            this.ChildElements.Clear();

            UIElement imageRendererElement = this.ImageRendererElement;
            imageRendererElement.Rect = this.RectInsideBorders;
            this.ChildElements.Add(imageRendererElement);
		}
	}

	/// <summary>
	/// The designer for the <see cref="UltraPictureBox"/>.
	/// </summary>
	public class UltraPictureBoxDesigner : UltraControlDesigner
	{
		/// <summary>
		/// Returns the SelectionRules for the object being designed.
		/// </summary>
		public override SelectionRules SelectionRules
		{
			get
			{
				// With AutoSize on, the control's size comes from its content, so all four resize
				// handles are removed in the designer.
				UltraPictureBox pictureBox = this.Control as UltraPictureBox;

				// if autosize is true, then we don't want to allow the control to be resized
				if (pictureBox != null && pictureBox.AutoSize)
					return (base.SelectionRules & ~(SelectionRules.TopSizeable | SelectionRules.BottomSizeable | SelectionRules.LeftSizeable | SelectionRules.RightSizeable));
				else
					return base.SelectionRules;
				
			}
		}
	}
}
