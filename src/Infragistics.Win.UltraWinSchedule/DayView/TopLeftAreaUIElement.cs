namespace Infragistics.Win.UltraWinSchedule.DayView
{
	using System.Drawing;
	using System.Windows.Forms;

	using Infragistics.Win.Layout;


	#region TopLeftAreaUIElement Class

	/// <summary>
	/// UIElement object of the top-left of the day view where the optional time zone labels are drawn.
	/// </summary>
	public class TopLeftAreaUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new instance of the TopLeftAreaUIElement class.
		/// </summary>
		/// <param name="parent">The containing parent element.</param>
		public TopLeftAreaUIElement( UIElement parent ) : base( parent )
		{

		}

		#region DrawImageBackground

		/// <summary>
		/// Overrides the DrawImageBackground and draws nothing.  Required to avoid erasing the parent control.
		/// </summary>
		/// <param name="drawParams">Structure containing parameters to the draw method.</param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{

		}

		#endregion // DrawImageBackground

		#region DrawBorders

		/// <summary>
		/// Draws nothing.  Overriden to avoid conflicting with any other conditions drawn in the day view.
		/// </summary>
		/// <param name="drawParams">Structure containing parameters to the draw method.</param>
		protected override void DrawBorders( ref UIElementDrawParams drawParams )
		{
			// Don't draw borders since this will conflict with conditions.
			//
		}

		#endregion // DrawBorders

		#region InitAppearance

		/// <summary>
		/// Called before drawing to initialize the Appearance to use for this UIElement.
		/// </summary>
		/// <param name="appearance">Structure containing the appearance properties to apply.</param>
		/// <param name="requestedProps">The properties to apply.</param>
		protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
		{
			// Both the image lookup and the label background here come from the time slot
			// descriptor appearance, so this area matches the column of time slot descriptors
			// beside it.
			this.DayView.ResolveTimeSlotDescriptorAppearance( ref appearance, ref requestedProps );
		}

		#endregion // InitAppearance

		#region DayView

		/// <summary>
		/// the owning DayView.
		/// </summary>
		internal UltraDayView DayView
		{
			get
			{ 
				// Valid only while this element belongs to an UltraDayView; any other owning
				// control makes this cast throw.
				return (UltraDayView)this.Control;
			}
		}

		#endregion // DayView

		#region PositionChildElements

		/// <summary>
		/// 	Dependent to reposition its child elements relative to one another.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The old children are kept so existing time zone label elements can be reused rather
			// than recreated on every layout pass.
			UIElementsCollection childElements = this.childElementsCollection;

			// Clear out our element list so it gets rebuilt
			this.childElementsCollection = null;

			// Rectangle variables.
			Rectangle r;

			//-----------------------------------------------------------------------------
			// Draw the ImageObject if one is specified.
			AppearanceData appApp = new AppearanceData();
			// The flag value is passed through as it stands; InitAppearance below resolves only
			// the properties it names.
			AppearancePropFlags flags = (AppearancePropFlags)0x200001F0;

			this.InitAppearance(ref appApp, ref flags);
			// When no Image is resolved, no image element is added and the area shows only the
			// time zone labels.
			if ( appApp.Image != null && appApp.Image is Image )
			{
				Image img = (Image)appApp.Image;
				HAlign hAlign = HAlign.Default;
				VAlign vAlign = VAlign.Default;
				ImageUIElement imgElem = new ImageUIElement( this, img);

				// Default alignment centres the image in both directions.
				if (appApp.ImageHAlign == HAlign.Default)
					hAlign = HAlign.Center;
				else
					hAlign = appApp.ImageHAlign;
				if (appApp.ImageVAlign == VAlign.Default)
					vAlign = VAlign.Middle;
				else
					vAlign = appApp.ImageVAlign;

				// Leaves a 2-pixel margin on every side. For example, a 100x40 inner area becomes
				// 96x36 at offset (2,2).
				Rectangle rect = this.RectInsideBorders;
				rect.X += 2;
				rect.Width -= 2;
				rect.Width -= 2;
				rect.Y += 2;
				rect.Height -= 2;
				rect.Height -= 2;

				//-------------------------------------------------------
				// horizontal alignment
				//-------------------------------------------------------
				switch(hAlign)
				{
					case HAlign.Left:
					case HAlign.Default:
					{
						// The image is never stretched. It is only shrunk into when smaller, so a
						// larger image keeps the full inset width and gets clipped.
						if (img.Width<rect.Width)
							rect.Width = img.Width;
						break;
					}
					case HAlign.Center:
					{
						if (img.Width<rect.Width)
						{
							// For example, a 96-wide area and a 32-wide image give X += 32, which
							// centres the image.
							rect.X +=(rect.Width - img.Width)/2;
							rect.Width = img.Width;
						}
						break;
					}
					case HAlign.Right:
					{
						if (img.Width<rect.Width)
						{
							// Anchors the image's right edge to the inset area's right edge.
							rect.X = rect.Right - img.Width;
							rect.Width = img.Width;
						}
						break;
					}
				}
				//-------------------------------------------------------
				// vertical alignment
				//-------------------------------------------------------
				switch(vAlign)
				{
					case VAlign.Top:
					{
						if (img.Height<rect.Height)
							rect.Height = img.Height;
						break;
					}
					case VAlign.Default:
					case VAlign.Middle:
					{
						if (img.Height<rect.Height)
						{
							// For example, a 36-high area and a 16-high image give Y += 10.
							rect.Y +=(rect.Height - img.Height)/2;
							rect.Height = img.Height;
						}
						break;
					}
					case VAlign.Bottom:
					{
						if (img.Height<rect.Height)
						{
							rect.Y = rect.Bottom - img.Height;
							rect.Height = img.Height;
						}
						break;
					}
				}
				
				// The image element is created fresh on each pass and is not reused from the old
				// children.
				imgElem.Rect = rect;

				// Add this element to the collection.
				this.ChildElements.Add( imgElem );
			}
			//-----------------------------------------------------------------------------

			string currentTimeZoneLabel = DayView.CurrentTimeZoneLabel;
			
			// Determine the inner area of the border.
			r = this.RectInsideBorders;

			// The additional zone takes the left half and the current zone the right half. Without
			// it, the current zone fills the whole area.
			if ( this.DayView.AdditionalTimeZoneVisible )
			{
				string additionalTimeZoneLabel = DayView.AdditionalTimeZoneLabel;

				if ( additionalTimeZoneLabel != null && additionalTimeZoneLabel.Length > 0 )
				{
					// Reuses the first old label found and removes it from the old list, so the
					// current-zone lookup below gets a different element.
					TimeZoneLabelUIElement tzAdditionalElem = UltraDayViewUIElement.ExtractExistingElement( childElements, typeof( TimeZoneLabelUIElement ), true ) as TimeZoneLabelUIElement;

					if ( null == tzAdditionalElem )
					{
						tzAdditionalElem = new TimeZoneLabelUIElement( this, additionalTimeZoneLabel );
					}
					else
					{
						tzAdditionalElem.Text = additionalTimeZoneLabel;
					}

					// Position the element 1/2 on the left and 1/2 on the right.
					Rectangle rect = r;
					rect.X = r.X + 2;
					// For example, r.Width = 81 gives a left half of 40 starting 2 pixels in, so
					// it overlaps the right half, which starts at 40, by 2 pixels.
					rect.Width = r.Width/2;

					tzAdditionalElem.Rect = rect;

					// Add this element to the collection.
					this.ChildElements.Add( tzAdditionalElem );
				}
			}

			// An empty or null label adds no element, so nothing is drawn for that zone.
			if ( currentTimeZoneLabel != null && currentTimeZoneLabel.Length > 0 )
			{
				TimeZoneLabelUIElement tzElem = UltraDayViewUIElement.ExtractExistingElement( childElements, typeof( TimeZoneLabelUIElement ), true ) as TimeZoneLabelUIElement;

				if ( null == tzElem )
				{
					tzElem = new TimeZoneLabelUIElement( this, currentTimeZoneLabel );
				}
				else
				{
					tzElem.Text = currentTimeZoneLabel;
				}

				// Position the element.  If we're drawing the additional time zone 1/2 on the right, otherwise the full area.
				Rectangle rect = r;
				if ( this.DayView.AdditionalTimeZoneVisible )
				{
					// Integer division: with an odd width the rightmost pixel column is left
					// uncovered.
					rect.X = r.X + r.Width/2;
					rect.Width = r.Width/2;
				}
				else
				{
					// Only X moves here, with Width unchanged, so the rectangle extends 2 pixels
					// past the right edge.
					rect.X += 2;
				}

				tzElem.Rect = rect;

				// Add this element to the collection.
				this.ChildElements.Add( tzElem );
			}
		}

		#endregion // PositionChildElements
	}

	#endregion // TopLeftAreaUIElement Class
}
