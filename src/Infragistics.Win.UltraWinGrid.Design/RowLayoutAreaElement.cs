/*
 * RowLayoutAreaElement is a borderless area with a ControlLight background that holds one
 * DesignerDataAreaUIElement and reports that element's size. ScrollableLayoutAreaUIElement hosts
 * such an area. On every layout pass it recomputes the area's size and passes both to the
 * scrollable base before that base positions scrollbars and content. Initialize must be called
 * before the first layout, because PositionChildElements dereferences the stored area.
 */
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	//=======================================================
	internal class RowLayoutAreaElement : UIElement
	{
		private DesignerDataAreaUIElement dataAreaElem = null;

		public RowLayoutAreaElement(UIElement parent) : base (parent)
		{
			this.dataAreaElem = new DesignerDataAreaUIElement(this);
		}

		//----------------------------------------------------------------------
		public override Infragistics.Win.UIElementBorderStyle BorderStyle
		{
			get 
			{ 
				return UIElementBorderStyle.None; 
			}
		}

		//----------------------------------------------------------------------
		protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// Supplies ControlLight only when back colour is requested. Clearing the flag before
			// calling the base stops the base from resolving it again.
			if ((requestedProps & (AppearancePropFlags)AppearancePropFlags.BackColor) == 
				(AppearancePropFlags)AppearancePropFlags.BackColor )
			{
				appData.BackColor = System.Drawing.SystemColors.ControlLight;
				requestedProps = (AppearancePropFlags)requestedProps & ~AppearancePropFlags.BackColor;
			}

			base.InitAppearance(ref appData, ref requestedProps);
		}

		//----------------------------------------------------------------------
		private RowLayoutDesignerUIElement MainElement
		{
			get
			{
				return (RowLayoutDesignerUIElement)this.GetAncestor(typeof(RowLayoutDesignerUIElement));
			}
		}

		//----------------------------------------------------------------------
		protected override void PositionChildElements()
		{
			this.ChildElements.Clear();
			this.ChildElements.Add(this.dataAreaElem);
			// The data area always fills the whole area inside the borders.
			this.dataAreaElem.Rect = this.RectInsideBorders;
		}

		//----------------------------------------------------------------------
		internal Size CalculateSize()
		{
			return this.dataAreaElem.CalculateSize();
		}
	}
	//
	//=======================================================

	//=======================================================
	internal class ScrollableLayoutAreaUIElement : ScrollableAreaUIElement
	{
		RowLayoutAreaElement rowLayoutArea = null;

		internal ScrollableLayoutAreaUIElement(UIElement parent):base(parent)
		{
		}

		internal void Initialize(RowLayoutAreaElement rowLayoutArea)
		{
			this.rowLayoutArea = rowLayoutArea;
		}

		protected override void PositionChildElements()
		{
			// Recomputing the size each pass keeps the scrollbars in step with the preview after
			// the band or layout changes.
			this.Initialize(this.rowLayoutArea, this.rowLayoutArea.CalculateSize());
			base.PositionChildElements();
		}
	}
	//
	//=======================================================
}
