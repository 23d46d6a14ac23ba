/*
 * Builds the designer's preview of one grid row. A data-area element holds a single intersection
 * element. That element finds a row of the designer's band and lays out either column headers plus
 * the row, or a card area, inset 20 pixels from the top-left. CalculateSize repeats the same
 * measurements so the enclosing layout area can size its scrollable content. Child elements are
 * cached across layout passes and discarded when the band changes. The band comes from the element
 * context, and MainElement is the RowLayoutDesignerUIElement ancestor; layout and sizing use
 * MainElement without a null check, so it must be present.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace Infragistics.Win.UltraWinGrid.Design
{
	//=======================================================
	internal class DesignerRowUIElement : RowUIElement
	{
		internal DesignerRowUIElement(UIElement parent)
			:base(parent)
		{
		}

		/// <summary>
		/// Exposes the protected InitializeRow so the intersection element can rebind the displayed
		/// row on every layout pass.
		/// </summary>
		internal void Initialize(UltraGridRow row)
		{
			base.InitializeRow(row);
		}
	}
	//
	//=======================================================

	//=======================================================
	internal class DesignerCardAreaUIElement : CardAreaUIElement
	{
		internal DesignerCardAreaUIElement(UIElement parent, UltraGridRow row)
			:base(parent, row)
		{
		}

		internal void Initialize(UltraGridRow row)
		{
			base.InitializeRow(row);
		}

		// no border
		//
		public override UIElementBorderStyle BorderStyle
		{
			get { return UIElementBorderStyle.None; }
		}

		/// <summary>
		/// Fills only the rectangle of the first descendant RowUIElement, not the whole card area;
		/// when there is no such descendant, no back colour is drawn.
		/// </summary>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			RowUIElement rowElem = (RowUIElement)this.GetDescendant(typeof(RowUIElement));
			if (rowElem != null)
			{
				drawParams.DrawBackColor(rowElem.Rect);
			}
		}
	}
	//
	//=======================================================

	//=======================================================
	internal class DesignerDataAreaUIElement : DataAreaUIElement
	{
		/// <summary>
		/// Created once in the constructor and re-added on every positioning pass, so the child
		/// list never holds anything else.
		/// </summary>
		private DesignerRowColRegionIntersectionUIElement rowColElem = null;

		internal DesignerDataAreaUIElement(UIElement parent)
			:base(parent)
		{
			this.rowColElem = new DesignerRowColRegionIntersectionUIElement(this);
		}

		//----------------------------------------------------------------------
		protected override void PositionChildElements()
		{
			// Clearing before adding keeps the list at exactly one child, which fills the area
			// inside the borders.
			this.ChildElements.Clear();
			this.ChildElements.Add(this.rowColElem);
			this.rowColElem.Rect = this.RectInsideBorders;
		}

		//----------------------------------------------------------------------
		internal Size CalculateSize()
		{
			return this.rowColElem.CalculateSize();
		}

		//----------------------------------------------------------------------
		protected override void VerifyChildElements(ControlUIElementBase controlElement, bool recursive)
		{
			// first call base
			//
			base.VerifyChildElements(controlElement, false);

			// now verify children
			//
			if (recursive)
			{
				// The base was asked to verify only this level; when recursive, this loop then
				// verifies each child with recursion on.
				for (int i=0; i<this.ChildElements.Count; i++)
				{
					UIElement embeddableUIElement = this.ChildElements[i];
					if (embeddableUIElement != null)
					{
						embeddableUIElement.VerifyChildElements( true );
					}
				}
			}
		}

		protected override bool RowLayoutDesignerElement
		{
			get
			{
				return true;
			}
		}


	}
	//=======================================================

	//=======================================================
	internal class DesignerRowColRegionIntersectionUIElement : RowColRegionIntersectionUIElement
	{
		private const int ROW_OFFSET_X = 20;
		private const int ROW_OFFSET_Y = 20;
		/// <summary>
		/// Cached child elements, rebuilt lazily; lastBand records the band they were built for.
		/// </summary>
		private BandHeadersUIElement bandHeadersElem = null;
		private DesignerRowUIElement rowElem = null;
		private DesignerCardAreaUIElement cardAreaElem = null;
		private UltraGridBand lastBand = null;

		/// <summary>
		/// The scroll regions are taken from the grid only when a band is already available from
		/// the context at construction.
		/// </summary>
		internal DesignerRowColRegionIntersectionUIElement(UIElement parent)
			:base(parent)
		{
			if (this.Band != null)
			{
				base.Initialize(this.Band.Layout.Grid.ActiveRowScrollRegion, this.Band.Layout.Grid.ActiveColScrollRegion);
			}
		}

		//----------------------------------------------------------------------
		private UltraGridBand Band
		{
			get
			{
				return (UltraGridBand)this.GetContext(typeof(UltraGridBand));
			}
		}

		//----------------------------------------------------------------------
		private UltraGridRow FindRow(RowsCollection rows, UltraGridBand band)
		{
			// Depth-first search that only ever looks at the first row of each collection: it
			// returns that row when it is not a group-by row and belongs to the band. Otherwise it
			// descends into each of that row's child bands in order. For a grandchild band, the
			// path is the first root row, then the first row of each child band, until a match;
			// other root rows are never examined. An empty or null collection yields null.
			if (rows == null || rows.Count <= 0)
			{
				return null;
			}

			if (!(rows[0] is UltraGridGroupByRow) && rows[0].Band == band)
			{
				return rows[0];
			}
			else
			{
				for (int i=0; i<rows[0].ChildBands.Count; i++)
				{
					UltraGridRow foundRow = this.FindRow(rows[0].ChildBands[i].Rows, band);
					if (foundRow != null)
					{
						return foundRow;
					}
				}
				return null;
			}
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

			Rectangle r = this.RectInsideBorders;

			// Insets the row by 20 pixels on the left and top; CalculateSize adds the same 20 to
			// each dimension.
			r.Offset(20, 20);
			r.Width -= 20; // ROW_OFFSET_X;
			r.Height -= 20; // ROW_OFFSET_Y;

			// Find appropriate row to display in the designer. This needs to
			// handle the case where the band is nested so we find the band's
			// parent here.
			//
			UltraGridRow row = this.FindRow(this.Band.Layout.Grid.Rows, this.Band);

			// With no row for the band, no children are added and the area stays empty.
			if (row == null)
			{
				return;
			}

			// recreate elements if we switched bands
			//
			if (this.Band != this.lastBand)
			{
				// Nulling the cache forces every element below to be recreated for the new band.
				this.rowElem = null;
				this.bandHeadersElem = null;
				this.cardAreaElem = null;

				this.lastBand = this.Band;
			}

			if (!this.Band.CardView)
			{
				// The band's extent from the row selector sets the width of both the headers and
				// the row.
				int extent = this.Band.GetExtent(BandOrigin.RowSelector);

				Rectangle rowRect = r;
				rowRect.Width = extent;
				if (this.MainElement.AreColumnHeadersInSeparateArea)
				{
					if (this.bandHeadersElem == null)
					{
						this.bandHeadersElem = new BandHeadersUIElement(this, this.Band, true, null);
					}
					this.ChildElements.Add(this.bandHeadersElem);
				
					Rectangle headerBndRect = r;
					headerBndRect.Width = extent;
					// Subtracting the visible band header leaves only the column headers. For
					// example, a total of 40 with an 18-pixel band header gives 22, and the row
					// starts 22 pixels lower.
					headerBndRect.Height = this.Band.TotalHeaderHeight;
					if (this.Band.HeaderVisible)
					{
						headerBndRect.Height -= this.Band.Header.Height;
					}
					
					this.bandHeadersElem.Rect = headerBndRect;
					rowRect.Y = headerBndRect.Bottom;
				}
				else
				{
					// Without a separate header area the header element is discarded, and the row
					// starts at the top of the inset rectangle.
					this.bandHeadersElem = null;
				}
				
				if (this.rowElem == null)
				{
					this.rowElem = new DesignerRowUIElement(this);
				}
				
				this.ChildElements.Add(this.rowElem);
				this.rowElem.Initialize(row);
				// Auto-preview height is removed so only the cells show: a 60-pixel row with a
				// 20-pixel preview gets 40.
				rowRect.Height = row.Height;
				if (row.AutoPreviewEnabled )
				{
					rowRect.Height -= row.AutoPreviewHeight;
				}
				this.rowElem.Rect = rowRect;
			}
			else
			{
				if (this.cardAreaElem == null || this.Band != this.lastBand)
				{
					this.cardAreaElem = new DesignerCardAreaUIElement(this, row);
				}
				this.cardAreaElem.Initialize(row);
				this.ChildElements.Add(this.cardAreaElem);

				// Card width: the resolved card width, plus the label width and three spacings
				// when headers are separate, otherwise plus 4. Spacing defaults to 3; a
				// non-negative band override replaces it, and a non-negative layout override wins
				// because it is checked last. Example: 150 + 80 + 3·3 = 239.
				int width = this.Band.CardWidthResolved;
				if (this.MainElement.AreColumnHeadersInSeparateArea)
				{
					width += this.Band.CardLabelWidthResolved;
					int cardSpacing = 3;
					if (this.Band.HasOverride && this.Band.Override.CardSpacing >= 0 )
					{
						cardSpacing = this.Band.Override.CardSpacing;
					}
					if (this.Band.Layout.HasOverride && this.Band.Layout.Override.CardSpacing >= 0)
					{
						cardSpacing = this.Band.Layout.Override.CardSpacing;
					}
					width += 3 * cardSpacing;
				}
				else
				{
					width += 4;
				}
				r.Width = width;

				// Height comes from the parent collection's card area height, not from the row.
				r.Height = row.ParentCollection.CardAreaHeight;
				this.cardAreaElem.Rect = r;
			}
		}

		//----------------------------------------------------------------------
		internal Size CalculateSize()
		{
			// Uses MainElement.Band rather than the context band. When no band or row is found,
			// the size is 20 by 20.
			int width = 0;
			int height = 0;
			if (this.MainElement.Band != null)
			{
				UltraGridBand band = this.MainElement.Band;
				UltraGridRow row = this.FindRow(
					band.Layout.Grid.Rows,
					band);

				if (row != null)
				{
					if (!band.CardView)
					{
						width = band.GetExtent(BandOrigin.RowSelector);

						height = row.Height;
						// Row height plus column-header height. For example, with a 20-pixel row,
						// 40 total header height and a visible 18-pixel band header, the height is
						// 42.
						height = height + band.TotalHeaderHeight;
						height = height - (band.HeaderVisible ? band.Header.Height : 0);
					}
					else
					{
						int cardWidth = band.CardWidthResolved;

						if (this.MainElement.AreColumnHeadersInSeparateArea)
						{
							cardWidth += band.CardLabelWidthResolved;
							int cardSpacing = 3;
							if (band.HasOverride && band.Override.CardSpacing >= 0 )
							{
								cardSpacing = band.Override.CardSpacing;
							}
							if (band.Layout.HasOverride && band.Layout.Override.CardSpacing >= 0)
							{
								cardSpacing = band.Layout.Override.CardSpacing;
							}
							// Only one spacing is added here. With a 150 card width, 80 label
							// width and a spacing of 3, the result is 233.
							cardWidth += cardSpacing;
						}
						width = cardWidth;
						height = row.ParentCollection.CardAreaHeight;
					}
				}
			}

			// Adds the 20-pixel inset used by PositionChildElements; the example above gives width
			// + 20 by 62.
			return new Size(20 + width, 20 + height);
		}
	}
	//=======================================================


}
