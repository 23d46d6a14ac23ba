using System;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinScrollBar;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid.Design
{
	//=======================================================
	internal class ScrollableAreaUIElement : AdjustableUIElement
	{
		#region members
		/// <summary>
		/// Hosts one client element inside a clipped viewport and adds a vertical and/or horizontal
		/// scrollbar when the client's fixed size does not fit. The client is moved by the negative
		/// scroll position, and the part outside the viewport is clipped.
		/// </summary>
		private ContainerElement containerElem = null;
		private UIElement clientElem = null;
		private Size clientElemSize = Size.Empty;
		private ScrollBarInfo horizontalScrollBarInfo = null;
		private ScrollBarInfo verticalScrollBarInfo = null;
		private ScrollBarUIElement horizontalScrollBarElem = null;
		private ScrollBarUIElement verticalScrollBarElem = null;
		private int horizontalScrollPosition = 0;
		private int verticalScrollPosition = 0;
		private UIElementBorderStyle borderStyle = UIElementBorderStyle.Inset;
		private Border3DSide borderSides = Border3DSide.All;
		private bool inPositionChildElements = false;
		#endregion

		internal ScrollableAreaUIElement(
			UIElement parent):base(parent, true, true)
		{
		}

		#region client element stuff
		//----------------------------------------------------------------------
		internal UIElement ClientContainerElem
		{
			// Created on first access. PositionChildElements reads it through this property before
			// it uses containerElem directly, so the field is never null there.
			get
			{
				if (this.containerElem == null)
				{
					this.containerElem = new ContainerElement(this);
				}
				return this.containerElem;
			}
		}

		//----------------------------------------------------------------------
		internal void Initialize(UIElement clientElem, Size clientElemSize)
		{
			if (clientElem == null)
			{
				throw new ArgumentNullException("clientElem");
			}
			this.clientElem = clientElem;
			this.clientElemSize = clientElemSize;
		}

		//----------------------------------------------------------------------
		private ScrollBarInfo HorizontalScrollBarInfo
		{
            get
            {
				if (this.horizontalScrollBarInfo == null)
				{
                    // Created lazily on first layout that needs the bar. Until then, Scroll()
                    // finds the field null and does nothing for this axis.
                    this.horizontalScrollBarInfo = new ScrollBarInfo(this.Control, Orientation.Horizontal, null);

					this.horizontalScrollBarInfo.Scroll += new ScrollEventHandler(OnHorizontalScrollbarScrolled);
				}

				return this.horizontalScrollBarInfo;
			}
		}

		//----------------------------------------------------------------------
		private ScrollBarInfo VerticalScrollBarInfo
		{
			get
			{
				if (this.verticalScrollBarInfo == null)
				{				
					this.verticalScrollBarInfo = new ScrollBarInfo(this.Control, Orientation.Vertical, null);

					this.verticalScrollBarInfo.Scroll += new ScrollEventHandler(OnVerticalScrollbarScrolled);
				}

				return this.verticalScrollBarInfo;
			}
		}

		//----------------------------------------------------------------------
		private void OnHorizontalScrollbarScrolled(object sender, ScrollEventArgs e)
		{
			// A null argument means Scroll() set Value directly, so the new position is read back
			// from the info.
			if (e != null)
			{
				this.horizontalScrollPosition = e.NewValue;
			}
			else
			{
				this.horizontalScrollPosition = this.HorizontalScrollBarInfo.Value;
			}

			// Marking children dirty here lets a positioning pass already in progress pick up the
			// new offset later. Verifying now would re-enter PositionChildElements.
			this.DirtyChildElements(true);	

			// if a child is already in the middle of positioning its
			// children we want to return
			//
			if (this.inPositionChildElements )
			{
				return;
			}

			this.VerifyChildElements(true);
		}

		//----------------------------------------------------------------------
		private void OnVerticalScrollbarScrolled(object sender, ScrollEventArgs e)
		{
			if (e != null)
			{
				this.verticalScrollPosition = e.NewValue;
			}
			else
			{
				this.verticalScrollPosition = this.VerticalScrollBarInfo.Value;
			}

			this.DirtyChildElements(true);

			// if a child is already in the middle of positioning its
			// children we want to return
			//
			if (this.inPositionChildElements )
			{
				return;
			}

			this.VerifyChildElements(true);
		}

		//----------------------------------------------------------------------
		internal bool IsScrollbarShown(bool horizontal)
		{
			// A scrollbar counts as shown only while the last layout added it as a child. A
			// created but hidden bar is not in the collection.
			if (this.childElementsCollection != null)
			{
				for (int i = 0; i < this.childElementsCollection.Count; i++)
				{
					ScrollBarUIElement scrollBarElem = this.childElementsCollection[i] as ScrollBarUIElement;

					// the only child scrollbar element here should be an actual scrollbar element
					//
					if (scrollBarElem != null)
					{
						// get the elements scrollbar info (context)
						//
						ScrollBarInfo info = (ScrollBarInfo)scrollBarElem.GetContext( typeof(ScrollBarInfo), true );

						// make sure its valid
						//
						if (info != null)
						{
							if ( horizontal )
							{
								// if its the horizontal scrollbar, return true
								//
								if ( this.horizontalScrollBarInfo == info )
								{
									return true;
								}
							}
							else
							{
								// if its the vertical scrollbar, return true
								//
								if ( this.verticalScrollBarInfo == info )
								{
									return true;
								}
							}
						}
					}
				}
			}

			// no shown scrollbars found
			//
			return false;
		}

		//----------------------------------------------------------------------
		internal void Scroll(ScrollDirection direction, double scrollFactor)
		{
 			// The factor is clamped to 0..1 and picks a step between SmallChange and LargeChange.
 			// For example, with SmallChange 5, LargeChange 50 and factor 0.5, the step is 5 + 0.5
 			// * 45 = 27 after truncation.
 			if (scrollFactor < 0.0)
			{
				scrollFactor = 0.0;
			}
			else if (scrollFactor > 1.0)
			{
				scrollFactor = 1.0;
			}

	        ScrollBarInfo scrollbarInfo = null;
			if (ScrollDirection.Left == direction || ScrollDirection.Right == direction)
			{
				scrollbarInfo = this.horizontalScrollBarInfo;
			}
			else if (ScrollDirection.Above == direction || ScrollDirection.Below == direction)
			{
				scrollbarInfo = this.verticalScrollBarInfo;
			}

			if (scrollbarInfo != null)
			{
				int min = scrollbarInfo.Minimum;
				// The position is capped at Maximum - LargeChange so a full page of the client
				// stays in view. For example, Maximum 300 and LargeChange 100 allow at most 200.
				int max = (scrollbarInfo.Maximum - scrollbarInfo.LargeChange);
				int scrollChange = (int)(scrollbarInfo.SmallChange +
					scrollFactor * (scrollbarInfo.LargeChange - scrollbarInfo.SmallChange));
				int scrollPos = scrollbarInfo.Value;
				// Left and Above move toward 0. Right and Below move toward the maximum.
				scrollPos += (ScrollDirection.Above == direction || ScrollDirection.Left == direction) ? -scrollChange : scrollChange;
				scrollPos = Math.Min(max, Math.Max(min, scrollPos));
				scrollbarInfo.Value = scrollPos;
				if (scrollbarInfo == this.horizontalScrollBarInfo)
				{
					// Sets the stored position and relayouts, as a user scroll would.
					this.OnHorizontalScrollbarScrolled(null, null);
				}
				else if (scrollbarInfo == this.verticalScrollBarInfo)
				{
					this.OnVerticalScrollbarScrolled(null, null);
				}
			}
		}
		#endregion

		//----------------------------------------------------------------------
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				return this.borderStyle;
			}
			set
			{
				this.borderStyle = value;
			}
		}

		//----------------------------------------------------------------------
		public override Border3DSide BorderSides
		{
			get
			{
				return this.borderSides;
			}
			set
			{
				this.borderSides = value;
			}
		}

		//----------------------------------------------------------------------
		protected override bool ClipChildren
		{
			get
			{
				// Clipping is what hides the parts of an oversized client pushed outside the
				// viewport.
				return true;
			}
		}

		//----------------------------------------------------------------------
		protected override void PositionChildElements()
		{
			// Reentrancy guard. The flag is reset in finally, so an early return or exception
			// cannot leave it stuck.
			if (this.inPositionChildElements )
			{
				return;
			}

			this.inPositionChildElements = true;
			try
			{
				this.ChildElements.Clear();

				if (this.clientElem == null)
				{
					return;
				}

				Rectangle r = this.RectInsideBorders;

				Rectangle clientElemRect = new Rectangle(r.Location, this.clientElemSize);

				int verticalScrollBarWidth = SystemInformation.VerticalScrollBarWidth;
				int horizontalScrollBarHeight = SystemInformation.HorizontalScrollBarHeight;

				// NOTE: We don't need to have any logic for autoscrollmin size here
				// because that functionality hores horizontal and vertical scrollbars
				// from displaying (in the right conditions) unless there is enough
				// space to show it. Since this area is specifically meant to accommodate
				// a certain maximum size, all of the scrollbars are shown and hidden
				// as appropriate.


				// set the needed scrollbar bools
				//

				// is a vertical scrollbar needed
				//
				bool showVertScrollbar = false;

				// The vertical bar is decided against the full height. The horizontal check below
				// then takes away the vertical bar's width, so a vertical bar can make a
				// horizontal bar necessary.
				if ( this.clientElemSize.Height > r.Height )
				{
					showVertScrollbar = true;
				}

				// is a horizontal scrollbar needed. decrement our available width for a vertical scrollbar
				// if one is needed, to see if a horizontal scrollbar is needed
				//
				bool showHorzScrollbar = false;

				if ( this.clientElemSize.Width > r.Width - ( showVertScrollbar ? verticalScrollBarWidth : 0 ) )
				{
					showHorzScrollbar = true;
				}

				// add the container element that contains the clipping clientElem
				//
				this.ChildElements.Add( this.ClientContainerElem );

				int vertScrollBarWidthNeeded = showVertScrollbar ?  verticalScrollBarWidth : 0;
				int horzScrollBarHeightNeeded = showHorzScrollbar ?  horizontalScrollBarHeight : 0;

				// set up the vertical scroll bar
				//
				if ( showVertScrollbar )
				{
					// create/hook up to the scrollbar
					//
					if ( this.verticalScrollBarElem == null )
					{
						this.verticalScrollBarElem = new ScrollBarUIElement( this, this.VerticalScrollBarInfo );
					}

					// position it
					//
					Rectangle midVertRect = r;
					midVertRect.X = r.Right - verticalScrollBarWidth;
					midVertRect.Width = verticalScrollBarWidth;
					midVertRect.Height -= horzScrollBarHeightNeeded;

					this.verticalScrollBarElem.Rect = midVertRect;

					// add the scrollbar
					//
					this.ChildElements.Add( this.verticalScrollBarElem );
				
					// init
					//
					this.VerticalScrollBarInfo.Minimum = 0;

					// get the height of the client element
					//
					int vertLargestPossibleValue = this.clientElemSize.Height;

					// make sure our current value isn't too large
					//
					if ( this.VerticalScrollBarInfo.Value > vertLargestPossibleValue )
					{
						// Clamped before Maximum changes so the value never exceeds the client
						// height.
						this.VerticalScrollBarInfo.Value = vertLargestPossibleValue;
					}

					// don't allow the vert large increment to be < 10
					//
					int largeIncrement = Math.Max( 10, r.Height - horzScrollBarHeightNeeded );

					// only update the max if its different
					//
					if ( this.VerticalScrollBarInfo.Maximum != vertLargestPossibleValue )
					{
						this.VerticalScrollBarInfo.Maximum = vertLargestPossibleValue;

						// check the value again after setting the max
						//
						int verticalLargestPossibleCurrentValue = vertLargestPossibleValue + 1 - largeIncrement;

						if ( this.VerticalScrollBarInfo.Value > verticalLargestPossibleCurrentValue )
						{
							this.VerticalScrollBarInfo.Value = verticalLargestPossibleCurrentValue;
							this.verticalScrollPosition = this.VerticalScrollBarInfo.Value;
						}
					}

					// make sure the largeIncrement that we need to use
					// doesn't get reset in the set(max)
					//
					this.VerticalScrollBarInfo.LargeChange = largeIncrement;
					// One tenth of a page, never below 1. LargeChange 120 gives 12, and
					// LargeChange 10 gives 1.
					this.VerticalScrollBarInfo.SmallChange = System.Math.Max( 1, this.VerticalScrollBarInfo.LargeChange / 10);

					// set the position of the client element so we show the
					// proper relevant portion
					//
					clientElemRect.Y = r.Y - this.verticalScrollPosition ;
				}

				// set up the horz
				//
				if ( showHorzScrollbar )
				{
					// create/hook up to the scrollbar
					//
					if ( this.horizontalScrollBarElem == null )
					{
						this.horizontalScrollBarElem = new ScrollBarUIElement(this, this.HorizontalScrollBarInfo );
					}

					// position it
					//
					Rectangle rightHorizRect = r;
					rightHorizRect.Y = r.Bottom - horizontalScrollBarHeight;
					rightHorizRect.Height = horizontalScrollBarHeight;
					rightHorizRect.Width -= vertScrollBarWidthNeeded;

					this.horizontalScrollBarElem.Rect = rightHorizRect;

					// add the scrollbar
					//
					this.ChildElements.Add( this.horizontalScrollBarElem );

					// init
					//
					this.HorizontalScrollBarInfo.Minimum = 0;

					// get the width of the client element
					//
					int horizLargestPossibleValue = this.clientElemSize.Width;

					// make sure our current value isn't too large
					//
					if ( this.HorizontalScrollBarInfo.Value > horizLargestPossibleValue )
					{
						this.HorizontalScrollBarInfo.Value = horizLargestPossibleValue;
					}

					// don't allow the horiz large increment to be < 10
					//
					int largeIncrement = Math.Max( 10, r.Width - vertScrollBarWidthNeeded );

					// only update the max if its different
					//
					if ( this.HorizontalScrollBarInfo.Maximum != horizLargestPossibleValue )
					{
						this.HorizontalScrollBarInfo.Maximum = horizLargestPossibleValue;

						// check the value again after setting the max
						//
						int horizontalLargestPossibleCurrentValue = horizLargestPossibleValue + 1 - largeIncrement;

						if ( this.HorizontalScrollBarInfo.Value > horizontalLargestPossibleCurrentValue )
						{
							this.HorizontalScrollBarInfo.Value = horizontalLargestPossibleCurrentValue;
							this.horizontalScrollPosition = this.HorizontalScrollBarInfo.Value;
						}
					}

					// make sure the largeIncrement that we need to use
					// doesn't get reset in the set(max)
					//
					this.HorizontalScrollBarInfo.LargeChange = largeIncrement;
					this.HorizontalScrollBarInfo.SmallChange = System.Math.Max( 1, this.HorizontalScrollBarInfo.LargeChange / 10);

					// set the position of the client element so we show the
					// proper relevant portion
					//
					clientElemRect.X = r.X - this.horizontalScrollPosition ;
				}

				// did the client element go smaller than
				// the space alloted to us. if so, resize
				// it so at least the client area of the
				// scroll region is filled.
				//
				if ( clientElemRect.Width < r.Width - vertScrollBarWidthNeeded )
				{
					// Stretches a small client to fill the viewport so no uncovered strip is left
					// beside it.
					clientElemRect.Width = r.Width - vertScrollBarWidthNeeded;
				}

				if ( clientElemRect.Height < r.Height - horzScrollBarHeightNeeded )
				{
					clientElemRect.Height = r.Height - horzScrollBarHeightNeeded;
				}

				// set up the container elem client element
				//
				this.containerElem.Initialize(this.clientElem, clientElemRect);

				// set the rect of the clientElementContainer that now
				// occupies the upper left quadrant
				//
				this.containerElem.Rect = new Rectangle(r.X, r.Y, r.Width - vertScrollBarWidthNeeded , r.Height - horzScrollBarHeightNeeded );

				// need to fix the scrollbars when they intersect it
				//
				if ( showVertScrollbar )
				{
					if ( showHorzScrollbar )
					{
						// Plain element that covers the square where the two bars meet, which
						// neither bar's rect includes.
						UIElement buttonCornerElement = new UIElement( this );
						Rectangle buttonCornerRect = new Rectangle(r.Right - vertScrollBarWidthNeeded,
							r.Bottom - horzScrollBarHeightNeeded,
							vertScrollBarWidthNeeded , horzScrollBarHeightNeeded );

						buttonCornerElement.Rect = buttonCornerRect;

						this.ChildElements.Add( buttonCornerElement );
					}
				}



			}
			finally
			{
				this.inPositionChildElements = false;
			}
		}

		//----------------------------------------------------------------------
		protected override void OnDispose()
		{
			// The scrollbar infos are created and owned here, so they are disposed with this
			// element.
			if (this.verticalScrollBarInfo != null)
			{
				this.verticalScrollBarInfo.Dispose();
			}
			this.verticalScrollBarInfo = null;

			if (this.horizontalScrollBarInfo != null)
			{
				this.horizontalScrollBarInfo.Dispose();
			}
			this.horizontalScrollBarInfo = null;

			base.OnDispose();
		}

		//----------------------------------------------------------------------
		public override bool Adjustable
		{
			get
			{
				// This area is never user-resizable.
				return false;
			}
		}

		//======================================================
		private class ContainerElement : UIElement
		{
			private UIElement clientElem;
			private Rectangle clientElemRect = Rectangle.Empty;

			// class wrapper that holds the client element
			// so it can be freely positioned/clipped
			//
			internal ContainerElement(UIElement parent):base(parent)
			{
			}

			internal void Initialize(UIElement clientElem, Rectangle clientElemRect)
			{
				this.clientElem = clientElem;
				this.clientElemRect = clientElemRect;
			}

			protected override void PositionChildElements()
			{
				this.ChildElements.Clear();

				this.clientElem.Rect = this.clientElemRect;
				
				this.ChildElements.Add(this.clientElem);
			}

			protected override void DrawBackColor(ref UIElementDrawParams drawParams)
			{
				// no backcolor here
				//
			}
		}
		//
		//======================================================

		//----------------------------------------------------------------------
		internal enum ScrollDirection
		{
			/// <summary>
			/// Scroll left.
			/// </summary>
			Left,
			/// <summary>
			/// Scroll right.
			/// </summary>
			Right,
			/// <summary>
			/// Scroll above.
			/// </summary>
			Above,
			/// <summary>
			/// Scroll below.
			/// </summary>
			Below,
		}



	}
	//=======================================================
}
