using System;
using System.Drawing;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.Layout;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.WeekView;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// UI element that displays a single-day Appointment.
	/// </summary>
	public class SingleDayAppointmentUIElement: ResizableMultiDayActivityUIElement
	{
		/// <summary>
		/// Set on a left-button press in an adjustable area and cleared on mouse up; mouse moves
		/// resize the appointment only while it is set.
		/// </summary>
		private Boolean isResizing = false;
		private ActivityDragInfo dragInfo = new ActivityDragInfo();

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="parent">The parent UIElement.</param>
		public SingleDayAppointmentUIElement( UIElement parent ) : base( parent )
		{
		}

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="parent">The parent UIElement.</param>
		public SingleDayAppointmentUIElement( UIElement parent, Appointment appointment ) : base( parent )
		{
			this.PrimaryContext = appointment;
		}

		public override ISelectableItem SelectableItem
		{
			get
			{
				return this.Appointment as ISelectableItem;
			}
		}

		public Appointment Appointment
		{
			get
			{
				return this.PrimaryContext as Appointment;
			}
		}

		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				// Return the explicit border style for an appointment.
				if ( this.Appointment.AllDayEvent )
					return UIElementBorderStyle.Raised;
				else
					return UIElementBorderStyle.None;
			}
		}

		protected override bool ClipChildren
		{
			get
			{
				return true;
			}
		}

		protected override void PositionChildElements()
		{
			UIElementsCollection oldElements = this.ChildElements;
			if ( childElementsCollection != null )
			{
				childElementsCollection = null;
			}

			this.AddChildUIElements(oldElements);
		}

		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
			
			// Resolve the resolved appearances
			viewBase.ResolveAppointmentAppearance( this.Appointment, ref appearance, ref requestedProps );
		}
		

		public override bool Adjustable
		{
			get
			{
				UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
				
				// Only unlocked all-day events can be resized.
				if( this.Appointment.Locked || !this.Appointment.AllDayEvent )
					return false;
				
				Point ptScreen = Cursor.Position;
				// Get the mouse location in client coordinates.
				Point ptClient = viewBase.PointToClient( ptScreen );

				return true;
			}
		}
		
		private void AddChildUIElements(UIElementsCollection oldElements)
		{
			if( this.ShouldTimeRangeUIElementBeDrawn() )
			{
				SingleDayAppointmentTimeRangeUIElement dateTimeElement = new SingleDayAppointmentTimeRangeUIElement( this );
				this.ChildElements.Add( dateTimeElement );

				SingleDayAppointmentSubjectUIElement singleDayAppointmentSubjectUIElement = this.GetSingleDayAppointmentSubjectUIElement( oldElements );
				// The subject fills the width left after the time range element, and the time
				// range must be added first because its width comes from its constructor.
				singleDayAppointmentSubjectUIElement.Rect = new Rectangle( this.RectInsideBorders.Left + dateTimeElement.Rect.Width, RectInsideBorders.Top, RectInsideBorders.Width - dateTimeElement.Rect.Width, RectInsideBorders.Height );
				this.ChildElements.Add(singleDayAppointmentSubjectUIElement);
			}
			else
			{
				SingleDayAppointmentSubjectUIElement singleDayAppointmentSubjectUIElement = this.GetSingleDayAppointmentSubjectUIElement( oldElements );
				singleDayAppointmentSubjectUIElement.Rect = RectInsideBorders;
				this.ChildElements.Add(singleDayAppointmentSubjectUIElement);
			}
		}

		private Boolean ShouldTimeRangeUIElementBeDrawn()
		{
			if( this.Appointment.AllDayEvent )
				return false;

			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;
			if( viewBase.TimeDisplayStyle == TimeDisplayStyleEnum.None )
				return false;

			if( viewBase.TimeDisplayStyle != TimeDisplayStyleEnum.Clock )
			{
				Size timeSize = viewBase.MeasureString( this.GetTimeRangeDisplayString( false ), this );
				// The time text is shown only when the appointment is more than twice as wide as
				// that text, so the subject keeps at least half of the width.
				if( this.RectInsideBorders.Width > timeSize.Width * 2 )
					return true;
			}
			else
			{
				// The clock is shown only when the width is more than two clocks plus 1 pixel.
				if( this.RectInsideBorders.Width > viewBase.GetClockImageSizeConst() * 2 + 1 )
					return true;
			}

			return false;
		}

		private SingleDayAppointmentSubjectUIElement GetSingleDayAppointmentSubjectUIElement(UIElementsCollection oldElements)
		{
			// The subject element is reused if one exists, so that its embedded editor is kept.
			SingleDayAppointmentSubjectUIElement appointmentSubjectUIElement = UIElement.ExtractExistingElement( oldElements, typeof(SingleDayAppointmentSubjectUIElement), true, null ) as SingleDayAppointmentSubjectUIElement;
			if ( appointmentSubjectUIElement != null )
				return appointmentSubjectUIElement;

			return new SingleDayAppointmentSubjectUIElement( this );
		}

		internal String GetTimeRangeDisplayString( Boolean ignoreControlProperties )
		{
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)Control;
			
			// Use the Appointment's global TimeRangeDisplayStyle setting?
			// If so then don't use the display string assembled as shown below.
			// Instead call GetFormattedTime in UltraScheduleControlBase.
			if( viewBase.TimeDisplayStyle == TimeDisplayStyleEnum.UseSystemSetting )
			{
				if( viewBase.AppointmentEndTimeVisible )
					return UltraScheduleControlBase.GetFormattedAppointmentTime( this.Appointment, false ) + "-" + UltraScheduleControlBase.GetFormattedAppointmentTime( this.Appointment, true ); 
				return UltraScheduleControlBase.GetFormattedAppointmentTime( this.Appointment, false );
			}
			
			String startTime="", endTime="", timeSeparator = "";
			Boolean is12HourClock = true;
			
			// ignoreControlProperties always gives a 12-hour start-end range, even in 24-hour or
			// clock modes.
			if( ignoreControlProperties )
			{
				startTime= viewBase.GetTimeWithAMPMDesignator( this.Appointment.StartDateTime, true );
				endTime = viewBase.GetTimeWithAMPMDesignator( this.Appointment.EndDateTime, true );
				
				return startTime + "-"  + endTime;
			}

			// When a clock is displayed there is no time range string.
			if( viewBase.TimeDisplayStyle == TimeDisplayStyleEnum.Clock )
				return "";
			
			if( viewBase.TimeDisplayStyle == TimeDisplayStyleEnum.Time24Hour )
				is12HourClock = false;
				
			// Get the start time, and ammend the AM and PM designator to it.
			if( is12HourClock )
			{
				startTime = viewBase.GetTimeWithAMPMDesignator( this.Appointment.StartDateTime, true );
			}
			else
			{
				startTime = this.Appointment.StartDateTime.ToString("HH:mm");
			}

			// If we are displaying the end time, then also get this.
			if( viewBase.AppointmentEndTimeVisible )
			{
				if( is12HourClock )
				{
					endTime = viewBase.GetTimeWithAMPMDesignator( this.Appointment.EndDateTime, true );
				}
				else
				{
					endTime = this.Appointment.EndDateTime.ToString("HH:mm");
				}
					
				timeSeparator = "-";
			}

			return startTime + timeSeparator + endTime;
		}


		internal System.Drawing.Rectangle GetEditControlRect()
		{
			int x,y, width, height;
			
			UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)Control;
			x = this.Rect.Left + viewBase.GetDefaultPaddingConst();
			// The edit box starts at the subject element when there is one, otherwise at this
			// element's left plus padding.
			for(int i=0; i< this.ChildElements.Count; i++)
			{
				if( this.ChildElements[i] is SingleDayAppointmentSubjectUIElement )
				{
					SingleDayAppointmentSubjectUIElement sdasUIElement = (SingleDayAppointmentSubjectUIElement) this.ChildElements[i];
					x = sdasUIElement.Rect.Left + viewBase.GetDefaultPaddingConst();
					break;
				}
			}
			// The edit box is inset 2 pixels from the top and 4 pixels from the height in all.
			y = this.Rect.Top+2; //For margin 1px.
			height = this.Rect.Height-4; //For margin 2px, bottom and top
			width = this.RectInsideBorders.Right-x;

			return new Rectangle(x,y,width,height);			
		}

		/// <summary>
		/// Gets called when a controls needs to handle an OnMouseDown event
		/// </summary>
		/// <param name="args">Mouse event arguments</param>
		/// <param name="adjustableArea">Boolean flag indicating if the mouse point is in an adjustable area.</param>
		/// <returns>Boolean flag indicating wether to exit the loop. If true, OnMouseDown will not call its base class.</returns>
		protected override bool OnMouseDown( System.Windows.Forms.MouseEventArgs args, bool adjustableArea, ref UIElement captureMouseForElement )
		{
			UltraMonthViewSingleBase scheduler = this.Control as UltraMonthViewSingleBase;
			// A press on a resize edge first ends any in-place edit of this appointment and saves
			// it.
			if( adjustableArea &&
				scheduler != null &&
				scheduler.EditorInfoProvider.IsActivityInEditMode( this.Appointment ) )
			{
				scheduler.EditorInfoProvider.ExitEditMode( true );
			}

			if( args.Button == MouseButtons.Left )
			{
				// if the mouse point in the adjustable areas, then means the mouse is in the resizing mode 
				// of the appointment. then we should start recording the mouse position for composing the new
				// appointment whenever the mouse moving event fired later.
				if( adjustableArea )
				{
					// Capturing the mouse keeps move and up events coming here while the pointer
					// passes over other days.
					captureMouseForElement = this;
					isResizing = true;
					DateTime dtStart = this.Appointment.StartDateTime.Date;						
					Point point = new Point( args.X, args.Y );
					// Any adjustable point that is not on the right edge is treated as a left-edge
					// resize.
					if( this.PointInRightAdjustableArea( point ) )
					{
						this.IsRightResize = true;
						this.IsLeftResize = false;
					}
					else
					{
						this.IsRightResize = false;
						this.IsLeftResize = true;
					}
				
					dragInfo.StartDragDate = dtStart;
					dragInfo.LastDragDate = dtStart;

					// Returning true skips the base handling of the press.
					return true;
				}
			}

			return base.OnMouseDown( args, adjustableArea, ref captureMouseForElement );

		}

		/// <summary>
		/// Gets called when the mouse has been moved
		/// </summary>
		/// <param name="args">The mouse events arguments</param>
		protected override void OnMouseMove( System.Windows.Forms.MouseEventArgs args )
		{
			if( isResizing )
			{
				UltraMonthViewSingleBase viewBase = (UltraMonthViewSingleBase)this.Control;

				DateTime day;
				// The host control is taken to be either a month view or a week view; any other
				// type fails the cast.
				if( viewBase is UltraMonthViewSingle )
				{
					UltraMonthViewSingle monthView = (UltraMonthViewSingle)viewBase;
					DayUIElement dayUIElement = monthView.GetDayUIElementFromPoint( args.X, args.Y );
					if( dayUIElement == null )
						return;
					day = dayUIElement.Date;
				}
				else // it has to be a week view
				{
					UltraWeekView weekView = (UltraWeekView)viewBase;
					Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement dayUIElement = weekView.GetDayUIElementFromPoint( args.X, args.Y );
					if( dayUIElement == null )
						return;
					day = dayUIElement.Date;
				}

				// Nothing is done until the pointer reaches a different day, which avoids a
				// relayout on every small move.
				if( viewBase.RemoveTime(day) == dragInfo.LastDragDate )
					return;

				Point ptClient = new Point( args.X, args.Y );

				if( this.IsRightResize )
				{
					// Only the date changes; the time of day is kept. Milliseconds are dropped.
					this.Appointment.EndDateTime = new DateTime(	day.Year, 
						day.Month, 
						day.Day, 
						Appointment.EndDateTime.Hour, 
						Appointment.EndDateTime.Minute, 
						Appointment.EndDateTime.Second );
				}
				else
				{
					this.Appointment.StartDateTime = new DateTime(	day.Year, 
						day.Month, 
						day.Day, 
						Appointment.StartDateTime.Hour, 
						Appointment.StartDateTime.Minute, 
						Appointment.StartDateTime.Second );
				}

				// The whole control's layout is dirtied, so every cell the event now covers is
				// redrawn.
				viewBase.GetControlUIElement().DirtyChildElements( true );
				dragInfo.LastDragDate = day.Date;

			}

		}

		/// <summary>
		/// Gets called when the left button of the mouse is up.
		/// </summary>
		/// <param name="args">The MouseEventArgs that contain information about the mouse message.</param>
		/// <returns>Boolean flag indicating wether the loop should be exited.</returns>
		protected override bool OnMouseUp( MouseEventArgs args )
		{
			if ( isResizing )
			{
				// Returning true marks the mouse up as handled, so the resize is ended here.
				isResizing = false;
				return true;
			}

			return base.OnMouseUp( args );
		}

	}
}
