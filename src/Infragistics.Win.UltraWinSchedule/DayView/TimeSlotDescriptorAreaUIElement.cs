#region Using directives

using System;
using Infragistics.Win;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;

using Infragistics.Win.UltraWinSchedule;
#endregion //Using directives	

namespace Infragistics.Win.UltraWinSchedule.DayView
{

	/// <summary>
	/// TimeSlot Descriptor Area UIElement
	/// </summary>
	/// <seealso cref="UIElement"/>
	public class TimeSlotDescriptorAreaUIElement : UIElement
	{
		#region Fields

		/// <summary>
		/// True for the main time-zone column; false for the optional second time-zone column to
		/// its left.
		/// </summary>
		bool						 isMainTimeSlotDescriptorAreaElement;

		#endregion //Fields

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="TimeSlotDescriptorAreaUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param>  
		public TimeSlotDescriptorAreaUIElement(UIElement parent): base(parent)
		{
			// The single-argument constructor always builds the main column.
			this.isMainTimeSlotDescriptorAreaElement = true;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="TimeSlotDescriptorAreaUIElement"/> class.
		/// </summary>
		/// <param name="parent">Parent element reference.</param> 
		/// <param name="isMainTimeSlotDescriptorAreaElement">Indicates whether this element is the main time slot descriptor element.</param> 
		public TimeSlotDescriptorAreaUIElement(UIElement parent, bool isMainTimeSlotDescriptorAreaElement): base(parent)
		{
			this.Initialize(isMainTimeSlotDescriptorAreaElement);
		}

		#endregion //Constructors

		#region Methods

		#region DrawBackColor

		/// <summary>
		/// Draws background.
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			return;
		}
		#endregion //DrawBackColor

		#region DrawImageBackground

		/// <summary>
		/// Draws image background
		/// </summary>
		/// <param name="drawParams">Provides draw parameters.</param>  
		protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
		{
			return;
		}
		#endregion //DrawImageBackground

		#region PositionChildElements

		/// <summary>
		/// Positions child elements.
		/// </summary>
		protected override void PositionChildElements()
		{

			UIElementsCollection cc = this.ChildElements;
			this.childElementsCollection = null;

			// With no visible descriptors, the cleared collection is left empty and no time labels
			// or indicators are shown.
			if (this.DayView.TotalVisibleTimeSlotDescriptors < 1) return;

			Rectangle r;


			int y	  = this.RectInsideBorders.Top;
			// The main column starts at the first visible slot; the second zone starts at the slot
			// shifted by the time-zone difference.
			int index = this.IsMainTimeSlotDescriptorAreaElement
				 		 ? this.DayView.FirstVisibleTimeSlotIndex 
                        : this.FirstTimeSlotIndexOffset;

			int end = index;


			bool wasFirstCompletelyVisibleDescriptorFound = false;

			// The second zone lays out one extra descriptor. Its start is shifted, so without the
			// extra one a partly shown label could leave a gap at the bottom.
			int extraDescriptors = this.IsMainTimeSlotDescriptorAreaElement ? 0 : 1;

			for (int i = 0; i < this.DayView.TotalVisibleTimeSlotDescriptors + extraDescriptors; i++)
			{
				// The index wraps to the first slot of the day; i keeps counting, so the loop still
				// ends and only the first pass gets the first-descriptor handling.
				if (index >= this.DayView.TimeSlots.Count)
				{
					index = 0;
				}

				end = index;

				int beginning;

				// Only the first descriptor can be partly scrolled off the top. Its start is moved
				// back to the descriptor's first slot so the label lines up with the grid.
				if (0 == i)
				{
					// calculate the distance of end from the start of containing descriptor
					//
					int distanceToStart = this.DayView.GetTimeSlotPositionInDescriptor(end);

					if (distanceToStart != 0)
					{
						// find out first time slot of the descriptor containing the visible time slot
						//
						beginning = end - distanceToStart;
					}
					else
						beginning = end;
				}
				else
					beginning = end;

				// set the next time slot in the loop
				//
				index = beginning + this.DayView.TimeSlotsPerDescriptor;

				UIElement element = (UIElement)UIElement.ExtractExistingElement(cc, typeof(TimeSlotDescriptorUIElement), true);

				if (null == element)
				{
					// Only the first descriptor whose first slot is actually visible is marked
					// fully visible; later ones, and a cut-off first one, are not.
					if (beginning == end && !wasFirstCompletelyVisibleDescriptorFound)
					{
						element = new TimeSlotDescriptorUIElement(this, beginning, end, 0 == i, true, i == this.DayView.TotalVisibleTimeSlotDescriptors - 1);
						wasFirstCompletelyVisibleDescriptorFound = true;
					}
					else
						element = new TimeSlotDescriptorUIElement(this, beginning, end, 0 == i, false, i == this.DayView.TotalVisibleTimeSlotDescriptors - 1);
				}
				else
				{
					((TimeSlotDescriptorUIElement)element).FirstTimeSlotIndex        = beginning;
					((TimeSlotDescriptorUIElement)element).FirstVisibleTimeSlotIndex = end;
					((TimeSlotDescriptorUIElement)element).IsFirstDescriptor         = (0 == i);
					((TimeSlotDescriptorUIElement)element).IsLastDescriptor          = (i == this.DayView.TotalVisibleTimeSlotDescriptors - 1);

					// Only the first completely visible descriptor gets this property set
					//
					if (beginning == end && !wasFirstCompletelyVisibleDescriptorFound)
					{
						((TimeSlotDescriptorUIElement)element).IsFirstCompletelyVisibleDescriptor = true;
						wasFirstCompletelyVisibleDescriptorFound = true;
					}
					else
						((TimeSlotDescriptorUIElement)element).IsFirstCompletelyVisibleDescriptor = false;

				}

				r = this.RectInsideBorders;

				// A partly hidden descriptor is moved up by the hidden slots. Example: 2 hidden
				// slots at 20 px each put its top 40 px above y, and ClipChildren trims the hidden
				// part.
				if (beginning == end)
					r.Y = y;
				else
					r.Y = y - ((end - beginning) * this.DayView.TimeSlotHeight);

				r.Height = this.DayView.TimeSlotDescriptorHeight;

				y = r.Y + this.DayView.TimeSlotDescriptorHeight;

				element.Rect = r;



				this.ChildElements.Add(element);
			}

			if (this.IsMainTimeSlotDescriptorAreaElement)
			{
				#region UpIndicator

				if (this.DayView.ShowMoreItemsUpIndicator)
				{

					ImageUIElement element = new ImageUIElement(this, this.DayView.MoreItemsUpImage);
				
					r = this.RectInsideBorders;

					// The up arrow goes at the top-right corner, at its image's natural size.
					r.X = r.Right - element.Image.Width;
					r.Width  = element.Image.Width;
					r.Height = element.Image.Height;

					
					
					element.Rect = r;

					this.ChildElements.Add(element);
				}

				#endregion //UpIndicator


				#region DownIndicator

				if (this.DayView.ShowMoreItemsDownIndicator)
				{

					ImageUIElement element = new ImageUIElement(this, this.DayView.MoreItemsDownImage);
				
					r = this.RectInsideBorders;

					r.X = r.Right - element.Image.Width;
					r.Y = r.Bottom - element.Image.Height;
					r.Width  = element.Image.Width;
					r.Height = element.Image.Height;

					element.Rect = r;

					this.ChildElements.Add(element);
				}

				#endregion //DownIndicator

				// if today is visible and within a range of this day - draw
				// the current time indicator
				//
				foreach (UIElement element in this.ChildElements)
				{
					TimeSlotDescriptorUIElement descriptor = element as TimeSlotDescriptorUIElement;

					if (descriptor != null && descriptor.ShouldDrawCurrentTimeIndicator)
					{
						// Only the first descriptor that wants the current-time marker gets one,
						// and the marker is inserted at index 0 so it draws before, that is
						// beneath, the labels.
						CurrentTimeIndicatorUIElement currentTimeIndicatorElement = UIElement.ExtractExistingElement(cc, 
							typeof(CurrentTimeIndicatorUIElement), 
							true) as CurrentTimeIndicatorUIElement;

						if (null == currentTimeIndicatorElement)
							currentTimeIndicatorElement = new CurrentTimeIndicatorUIElement(this);

						currentTimeIndicatorElement.Rect = descriptor.CurrentTimeIndicatorRect;

						this.ChildElements.Insert(0, currentTimeIndicatorElement);

						break;
					}
				}
			}
		}
		#endregion //PositionChildElements

		#endregion Methods

		#region Properties

		#region DayView

		internal UltraDayView DayView
		{
			get { return (UltraDayView)this.Control; }
		}
		#endregion //DayView

		#region BorderSides

		/// <summary>
		/// Gets value indicating on which sides of the border to draw the border of element.
		/// </summary>
		public override Border3DSide BorderSides
		{
			get
			{
				// The border is drawn only on the main column, and only when the second zone is
				// shown, as a left-side line separating the two columns.
				return this.DayView.AdditionalTimeZoneVisible && this.IsMainTimeSlotDescriptorAreaElement ?
					Border3DSide.Left : 0;
			}
		}
		#endregion //BorderSides

		#region BorderStyle

		/// <summary>
		/// Determines the border style of the UIElement when the element is sizable and
		/// the UIElement is unselected and does not have mouse hovering over it.
		/// </summary>
		/// <seealso cref="UIElement.BorderSides"/>
		/// <seealso cref="UIElement.BorderStyle"/>
		/// <seealso cref="UIElement"/>
		public override UIElementBorderStyle BorderStyle 
		{
			get 
			{
				return this.DayView.AdditionalTimeZoneVisible && this.IsMainTimeSlotDescriptorAreaElement ?
					UIElementBorderStyle.Solid : UIElementBorderStyle.None; 
			}	
		}
		#endregion //BorderStyle


		#region ClipChildren

		/// <summary>
		/// Indicates whether to clip child elements to the client rectangle of the element.
		/// </summary>
		protected override bool ClipChildren										
		{ 
			get { return true; } 
		}

		#endregion //ClipChildren

		#region FirstTimeSlotIndexOffset
		internal int FirstTimeSlotIndexOffset
		{
			get
			{
				if (this.IsMainTimeSlotDescriptorAreaElement)
					return 0;

				// The time part is cut off, so the offset is taken at midnight of today; a
				// daylight-saving change later in the day is not reflected.
				DateTime today = new DateTime(DateTime.Today.Year,
					DateTime.Today.Month,
					DateTime.Today.Day,
					0, 0, 0);

				TimeSpan localTimeOffset = System.TimeZone.CurrentTimeZone.GetUtcOffset(today);

				// When the local UTC offset is the negation of the second zone's offset, the
				// second column starts at the same slot as the main column. Only hours and minutes
				// are compared.
				if (localTimeOffset.Hours == -this.DayView.AdditionalTimeZoneUtcOffset.Hours &&
					localTimeOffset.Minutes == -this.DayView.AdditionalTimeZoneUtcOffset.Minutes)
					return this.DayView.FirstVisibleTimeSlotIndex;

				// Midnight local time is shifted by both offsets. Example: a local offset of +2 h
				// and a second-zone offset of -5 h give 03:00, whose slot becomes the shift.
				DateTime localTimeZoneTime = today.Subtract(localTimeOffset);
				DateTime adjustedTime	   = localTimeZoneTime.Subtract(this.DayView.AdditionalTimeZoneUtcOffset);

				int i = 0;	
				for (i = 0; i < this.DayView.TimeSlots.Count; i++)
				{
					TimeSlot slot = this.DayView.TimeSlots[i];

					int slotStartTime1 = slot.StartTime.Hour * 60 + slot.StartTime.Minute;
					int slotEndTime1   = slot.EndTime.Hour   * 60 + slot.EndTime.Minute;	

					int slotTime	   = adjustedTime.Hour   * 60 + adjustedTime.Minute;	

					// If no slot contains the time, i ends as TimeSlots.Count, which wraps below
					// to FirstVisibleTimeSlotIndex.
					if (slotTime >= slotStartTime1 && slotTime < slotEndTime1)
					{
						break;
					}
				}

				int time = i + this.DayView.FirstVisibleTimeSlotIndex;

				// Only one wrap is done; this relies on both terms being valid slot indexes less
				// than Count.
				if (time >= this.DayView.TimeSlots.Count)
					time -= this.DayView.TimeSlots.Count;

				return time;
			}
		}
		#endregion //FirstTimeSlotIndexOffset

		#region IsMainTimeSlotDescriptorAreaElement
		internal bool IsMainTimeSlotDescriptorAreaElement
		{
			get{ return this.isMainTimeSlotDescriptorAreaElement; }
		}
		#endregion //IsMainTimeSlotDescriptorAreaElement
		#endregion //Properties

		#region Initialize

		internal void Initialize(bool isMainTimeSlotDescriptorAreaElement)
		{
			this.isMainTimeSlotDescriptorAreaElement = isMainTimeSlotDescriptorAreaElement;
		}
		#endregion //Initialize
	}
}
