using System;
using System.Windows.Forms;
using System.Drawing;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.DayView
{
	#region DayUIElement

	/// <summary>
	/// Class used to display a column of time slots and appointments for a given day.
	/// </summary>
	public partial class DayUIElement : UIElement
	{
        /// <summary>
        /// Maximum number of columns into which time slots can be split to fit 
        /// overlapping appointments.
        /// </summary>
        internal static readonly int MAX_TIME_SLOT_COLUMNS = 64;

        /// <summary>
        /// The amount of spacing between the adjacent appointments.
        /// </summary>
        internal static readonly int INTER_APPT_SPACING = 4;

        #region Members

        private bool isFirstVisibleDay;

        #endregion Members

        #region Constructor

        /// <summary>
        /// The date is stored as PrimaryContext, and Date reads it back with the time cut off.
        /// </summary>
        public DayUIElement(UIElement parent, bool isFirstVisibleDay, DateTime date) : base( parent )
        {
            this.isFirstVisibleDay = isFirstVisibleDay;
            this.PrimaryContext = date;
        }
        #endregion Constructor

        #region Protected
        protected override void DrawImageBackground(ref UIElementDrawParams drawParams)
        {
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.ImageBackground;
			
			// If InitAppearance yields a defined property, the element will be skipped in the DrawExecute loop and hence not drawn
			this.InitAppearance( ref appData, ref flags );

			// Only draw this if an Appearance has not been set
			if (flags == 0)
				base.DrawImageBackground(ref drawParams);
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.BackColor;
			
			// If InitAppearance yields a defined property, the element will be skipped in the DrawExecute loop and hence not drawn
			this.InitAppearance( ref appData, ref flags );

			// Only draw the DayUIElement base Color if there is no specified appearance for the element/context combo
			if (flags == 0)
				base.DrawBackColor(ref drawParams);
        }


        protected override void DrawBorders(ref UIElementDrawParams drawParams)
        {
		}

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
        }

        protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
        {
            this.DayView.CalendarLook.ResolveDayAppearance(this.Date, ref appearance, 
                ref requestedProps, false, this.DayView.CalendarInfo.ActiveDay.Date.Date == this.Date.Date, false, 
                UltraScheduleControlBase.IsMonthAlternate(this.Date), this.DayView.CalendarInfo, false);

            // Call the base's implementation
            base.InitAppearance( ref appearance, ref requestedProps );
        }

        /// <summary>
        /// The time slots are laid out first, then the appointments that sit over them. Both reuse
        /// children taken from the old collection.
        /// </summary>
        protected override void PositionChildElements()
        {			

            UIElementsCollection oldElements = this.ChildElements;

            // Don't bother clearing - the helper methods
            // retrieve the elements that we want to keep
			this.childElementsCollection = null;


			// Create all the time slots for this day
			this.CreateTimeSlotElements( oldElements );


			// Add in all appointments for this day
			this.CreateAppointmentElements( oldElements );			
        }

		private void CreateTimeSlotElements(UIElementsCollection oldElements)
		{					
			// Create the child elements that are the day's time slots
			int currentTimeSlot = DayView.FirstVisibleTimeSlotIndex;

			for (int i = 0; i < this.DayView.TotalVisibleTimeSlots; i++)
			{
				TimeSlotUIElement timeSlot = (TimeSlotUIElement)UIElement.ExtractExistingElement(oldElements, typeof(TimeSlotUIElement), true);

                // While time slots are being selected or appointments dragged, new slot elements
                // are always built and none are reused.
                if (timeSlot == null ||
                    this.DayView.IsStateActive(UltraDayViewState.SelectingTimeSlots) ||
                    this.DayView.IsStateActive(UltraDayViewState.DraggingAppointments))
                {
                    timeSlot = new TimeSlotUIElement(this, currentTimeSlot, 
                        i == 0, this.IsFirstVisibleDay );
                }

                else
                {
                    timeSlot.TimeSlotIndex = currentTimeSlot; 
                    timeSlot.IsFirstTimeSlot = (i == 0);
                    timeSlot.InFirstVisibleDay = this.IsFirstVisibleDay;
                }
			
                Rectangle rc = this.RectInsideBorders;
                // Slot i sits i slot heights below the top, so a slot 20 pixels high with i = 3 is
                // placed 60 pixels down.
                rc.Y += i * this.DayView.TimeSlotHeight;
                rc.Height = this.DayView.TimeSlotHeight;
                timeSlot.Rect = rc;

                this.ChildElements.Add(timeSlot);
				currentTimeSlot++;						
			}			
		}

		private void CreateAppointmentElements( UIElementsCollection oldElements )
		{
			UltraCalendarInfo calInfo = this.DayView.CalendarInfo;					
			ApptHelper[] apptInfo;
            // This covers the whole day of this column, from the earliest time to the latest time.
            DateTime beginPeriod = UltraCalendarInfo.ForceEarliestTimeOfDay((DateTime)this.PrimaryContext);
            DateTime endPeriod = UltraCalendarInfo.ForceLatestTimeOfDay((DateTime)this.PrimaryContext);
            int arraySize = 0;

			// Grab a subset collection of all appointments that
			// will be make display on this day, the visible collection
			// includes display appointments in all day region.
            using (AppointmentsSubsetCollection apptsInDay = calInfo.GetAppointmentsInRange(beginPeriod, endPeriod))
            {
                // Start fleshing out information about the appointments subset list
                apptInfo = new ApptHelper[apptsInDay.Count];
                for (int i = 0; i < apptsInDay.Count; i++)
                {
                    Appointment appt = apptsInDay[i];
                    // Hidden appointments and those shown in the all-day area are skipped. Only
                    // the first arraySize entries of apptInfo are filled.
                    if (!appt.Visible)
                        continue;

                    if (this.DayView.DisplayAppointmentInAllDayEventArea(appt))
                        continue;

                    apptInfo[arraySize] = new ApptHelper(this.DayView, appt, (DateTime)this.PrimaryContext);
                    arraySize++;
                }
            }
			
			// With the list of appointments, determine the amount of collisions
			// of each timeslot throughout the day

			// Create a structure to store the timeslots' collision info
			TimeSlotHelper[] timeSlotInfo = new TimeSlotHelper[DayView.TimeSlots.Count];
			for (int j = 0; j < DayView.TimeSlots.Count; j++)
			{
				timeSlotInfo[j] = new TimeSlotHelper();
			}


			// Gather collision info
			for (int i = 0; i < arraySize; i++)
			{
				ApptHelper apptI = apptInfo[i];
                int firstFreeColumn = 0;

				// Determine the first free column at this location
				for (int j = apptI.StartingTimeSlot; j <= apptI.EndingTimeSlot; j++)
				{
					// Search for the first free column for this timeslot
    				if (firstFreeColumn < timeSlotInfo[j].FirstFreeColumn)
					{
						firstFreeColumn = timeSlotInfo[j].FirstFreeColumn;
					}
				}

				// Fill in the first free column for each timeslot that this
				// appointment uses
				for (int j = apptI.StartingTimeSlot; j <= apptI.EndingTimeSlot; j++)
				{
					// If there are more occupied columns, then we need to make 
					// room for up to this amount of apppointments
					timeSlotInfo[j].AddAppt(apptI, firstFreeColumn);
                    apptI.TimeSlotColumn = firstFreeColumn;
				}
			}


			// Traverse and record the maximum number of appointments that occupy any
			// given timeslot.  Record this information in the Appt's info.
			for (int i = 0;i < arraySize; i++)   
			{
				ApptHelper apptI = apptInfo[i];

				// Record number of occupied columns for this location
				for (int j = apptI.StartingTimeSlot; j <= apptI.EndingTimeSlot; j++)
				{
					apptI.LargestColumnCount = Math.Max(timeSlotInfo[j].MaxUsedColumn + 1, 
						apptI.LargestColumnCount);
				}
			}

            // it's know that information retrieved on the first stage is not
            // enough for setting correct LargestColumnCount, 
            // so let's check the other appointments colliding with the freshly
            // created subset of appoitnments collectively known as appointment
            // group. If any of those has a greater collumn then set
            // the LargestColumnCount of the appointment for the current appoitnment group
            // to the column number of that appointment
            bool foundApptWithMaxTimeLotGreaterThanMaxTimeSlot = false;
            // The count is spread between appointments that share slots until nothing changes, so
            // every appointment in a chain of overlaps gets the same width split. It stops because
            // counts only ever grow, up to the largest count present.
            do
            {
                foundApptWithMaxTimeLotGreaterThanMaxTimeSlot = false;
                for (int i = 0; i < arraySize; i++)   
                {
                    ApptHelper apptI = apptInfo[i];
                    for (int j = apptI.StartingTimeSlot; j <= apptI.EndingTimeSlot; j++)
                    {
                        TimeSlotHelper theTimeSlotHelper = timeSlotInfo[j];
                        for (int k = 0, size = theTimeSlotHelper.MaxUsedColumn + 1; k < size; k++)
                        {
                            ApptHelper theApptInCollumn = theTimeSlotHelper.Appts[k];
                            if (theApptInCollumn != apptI && theApptInCollumn != null && 
                                theApptInCollumn.LargestColumnCount > apptI.LargestColumnCount)
                            {
                                foundApptWithMaxTimeLotGreaterThanMaxTimeSlot = true;
                                apptI.LargestColumnCount = theApptInCollumn.LargestColumnCount;
                            }
                        }
                    }
                } // repeat until all appointments within a group have the correct LargestColumnCount
            } while (foundApptWithMaxTimeLotGreaterThanMaxTimeSlot);

			// Create the child elements that are the day's appointments using
			// the appointment level collision info we generated
			for (int i = 0; i < arraySize; i++)
			{
                // Only appointments with at least one visible slot and an assigned column get
                // elements.
                if (apptInfo[i].IsVisible && apptInfo[i].TimeSlotColumn > -1)
                {
                    AppointmentUIElement apptUIEl = null;
                    if (!this.DayView.IsStateActive(UltraDayViewState.ResizingAppointment))
                        apptUIEl = (AppointmentUIElement)UIElement.ExtractExistingElement(oldElements, typeof(AppointmentUIElement), true);

                    if (apptUIEl == null)
                        apptUIEl = new AppointmentUIElement(this, apptInfo[i].Appt);
                    else
                        apptUIEl.Appointment = apptInfo[i].Appt;

                    // Set the appointment's position and the size of it's bounding rectangle
                    Rectangle rc = this.RectInsideBorders;

                    // The color bar width is taken off first, then the rest is split into
                    // LargestColumnCount columns. The x offset is the sum of the earlier columns.
                    int[] appointmentColumnWidths = this.GetAppointmentColumnWidths(rc.Width - TimeSlotUIElement.COLOR_BAR_WIDTH, apptInfo[i].LargestColumnCount);
                    if (apptInfo[i].TimeSlotColumn != 0)
                        rc.X += this.GetWidthOfPreviousColumns(appointmentColumnWidths, apptInfo[i].TimeSlotColumn);

                    // pull appts out by one pixel
                    rc.X += 1;
                    rc.Width -= 1;
                    // This overwrites the width set just above. The 1 pixel shift of X is kept.
                    rc.Width = appointmentColumnWidths[apptInfo[i].TimeSlotColumn];

                    // Add spacing between most columns
                    if (apptInfo[i].LargestColumnCount > 1)
                        if (apptInfo[i].TimeSlotColumn != apptInfo[i].LargestColumnCount - 1)
                            rc.Width -= INTER_APPT_SPACING;

                    // Y is counted from the first visible slot and moved up one pixel. An
                    // appointment ending below the last visible slot is cut off there.
                    rc.Y += (apptInfo[i].StartingTimeSlot - this.DayView.FirstVisibleTimeSlotIndex) *
                        this.DayView.TimeSlotHeight;

                    rc.Y -= 1;

                    if (apptInfo[i].EndingTimeSlot > this.DayView.LastVisibleTimeSlotIndex)
                        rc.Height = (this.DayView.LastVisibleTimeSlotIndex - apptInfo[i].StartingTimeSlot + 1) *
                            this.DayView.TimeSlotHeight;
                    else
                        rc.Height = (apptInfo[i].EndingTimeSlot - apptInfo[i].StartingTimeSlot + 1) *
                            this.DayView.TimeSlotHeight;

                    apptUIEl.Rect = rc;

                    // add the appointment to the control
                    this.ChildElements.Add(apptUIEl);

                    if (apptInfo[i].Appt.Selected)
                    {
                        // Add to top and bottom of selected apt
                        AppointmentSelectedUIElement aptSel = (AppointmentSelectedUIElement)UIElement.ExtractExistingElement(oldElements, typeof(AppointmentSelectedUIElement), true);
                        if (aptSel == null)
                            aptSel = new AppointmentSelectedUIElement(this, apptInfo[i].Appt);
                        else
                            aptSel.Appointment = apptInfo[i].Appt;

                        rc = apptUIEl.Rect;
                        // The selection bars are COLOR_BAR_WIDTH tall. They overlap the top and
                        // bottom edges of the appointment by one pixel each.
                        rc.Y -= TimeSlotUIElement.COLOR_BAR_WIDTH - 1;
                        rc.Height = TimeSlotUIElement.COLOR_BAR_WIDTH;
                        aptSel.Rect = rc;
                        this.ChildElements.Add(aptSel);

                        aptSel = null;

                        aptSel = (AppointmentSelectedUIElement)UIElement.ExtractExistingElement(oldElements, typeof(AppointmentSelectedUIElement), true);
                        if (aptSel == null)
                            aptSel = new AppointmentSelectedUIElement(this, apptInfo[i].Appt);
                        else
                            aptSel.Appointment = apptInfo[i].Appt;

                        rc = apptUIEl.Rect;
                        rc.Y = rc.Bottom - 1;
                        rc.Height = TimeSlotUIElement.COLOR_BAR_WIDTH;
                        aptSel.Rect = rc;
                        this.ChildElements.Add(aptSel);
                    }
                    else if (DayView.AppointmentShadowVisibleResolved)
                    {
                        // Shadows are drawn only for appointments that are not selected. Two
                        // shadow elements are pulled from the old set, one for the bottom edge and
                        // one for the right.
                        AppointmentShadowUIElement appShadowBottom = UIElement.ExtractExistingElement(oldElements, typeof(AppointmentShadowUIElement), true) as AppointmentShadowUIElement;

                        if ( null == appShadowBottom )
                            appShadowBottom = new AppointmentShadowUIElement(this, apptInfo[i].Appt, UIElementShadowPosition.BottomEdge);
                        else
                            appShadowBottom.Initialize( apptInfo[i].Appt, UIElementShadowPosition.BottomEdge );

                        AppointmentShadowUIElement appShadowRight = UIElement.ExtractExistingElement(oldElements, typeof(AppointmentShadowUIElement), true) as AppointmentShadowUIElement;

                        if ( null == appShadowRight )
                            appShadowRight = new AppointmentShadowUIElement(this, apptInfo[i].Appt, UIElementShadowPosition.RightEdge);
                        else
                            appShadowRight.Initialize( apptInfo[i].Appt, UIElementShadowPosition.RightEdge );
                        
                        appShadowBottom.Rect = AppointmentShadowUIElement.GetRect( apptUIEl, UIElementShadowPosition.BottomEdge );
                        appShadowRight.Rect = AppointmentShadowUIElement.GetRect( apptUIEl, UIElementShadowPosition.RightEdge );
                        this.ChildElements.Add(appShadowBottom);
                        this.ChildElements.Add(appShadowRight);
                    }
                }



                // If the appointment currently isn't visible, adjust the scroll bars to
                // reveal the indicator
                if (!apptInfo[i].IsVisible)
                {
                    // An appointment with no visible slot turns on the up indicator if it ends
                    // before the first visible slot, and the down indicator otherwise.
                    if (apptInfo[i].EndingTimeSlot < this.DayView.FirstVisibleTimeSlotIndex)
                        this.DayView.ShowMoreItemsUpIndicator = true;
                    else
                        this.DayView.ShowMoreItemsDownIndicator = true;
                }
			}
		}

        /// <summary>
        /// Calculates the total width of the appointment bounds accumulates
        /// for all columns before a specified column.
        /// </summary>
        private int GetWidthOfPreviousColumns(int[] columWidths, int currentColumn)
        {
            int ret = 0;
            for (int i = 0; i < currentColumn; i++)
            {
                ret += columWidths[i];
            }
            return ret;
        }
        #endregion Protected

        #region Internal

        internal void SetPrimaryContext(object context)
        {
            this.PrimaryContext = context;
        }

        /// <summary>
        /// Returns true if the x coordinate relative to the owning control
        /// is over this element
        /// </summary>
        /// <param name="xCoordinate">X coordinate (in pixels) relative to the owning control</param>
        internal bool IsXCoordinateInElement( int xCoordinate )
        {
            Rectangle thisRect = this.Rect;
            return thisRect.Contains( xCoordinate,thisRect.Top );
        }

        internal bool IsYCoordinateInElement( int yCoordinate )
        {
            Rectangle thisRect = this.Rect;
            return thisRect.Contains(thisRect.Left,yCoordinate);
        }
		#endregion Internal

        #region Private
        internal UltraDayView DayView 
		{
			get
			{
				return (UltraDayView)this.Control;
			}
		}

		internal bool IsFirstVisibleDay
		{
			get
			{
				return this.isFirstVisibleDay;
			}
			set
			{
				this.isFirstVisibleDay = value;
			}
		}

		internal DateTime Date
		{
			get
			{
				// return just the date portion
				return ((DateTime)this.GetContext(typeof(DateTime))).Date;
			}
			set
			{
				this.SetPrimaryContext(value);
			}
		}

        internal VisibleDay VisibleDay
        {
            get
            {
                DateTime date = ((DateTime)this.GetContext(typeof(DateTime))).Date;
                return this.DayView.VisibleDays[ date ];
            }
        }
        #endregion Private

        #region DayUIElement.ApptHelper private class

        private class ApptHelper
		{
			internal UltraDayView DayView;
			internal Appointment Appt;

			// starting and ending timeslot indexes
			internal int StartingTimeSlot;
			internal int EndingTimeSlot;
            /// <summary>
            /// The value -1 means no column has been assigned yet.
            /// </summary>
            internal int TimeSlotColumn = -1;
            internal int TotalTimeSlots;
            internal int LargestColumnCount;

            internal ApptHelper(UltraDayView dayView, Appointment appt, DateTime date)
			{
				this.DayView = dayView;
				this.Appt = appt;

				// Determine where the appointment starts and ends
				this.SetStartingTimeSlot(date);
				this.SetEndingTimeSlot(date);

				TotalTimeSlots = EndingTimeSlot - StartingTimeSlot + 1;
			}

			private void SetStartingTimeSlot(DateTime date)
			{
				// Determine the nearest timeslot that includes the beginning
				// of this appointment
                StartingTimeSlot = this.DayView.GetStartingTimeSlotIndexForAppointmentOnDate(this.Appt, date);
			}

			private void SetEndingTimeSlot(DateTime date)
			{
				// Determine the nearest timeslot that includes the end
				// of this appointment
				this.EndingTimeSlot = this.DayView.GetEndingTimeSlotIndexForAppointmentOnDate(this.Appt, date);
			}

			internal bool IsVisible
			{
				get
				{
					for (int i = this.StartingTimeSlot; i <= this.EndingTimeSlot; i++)
					{
						if (DayView.TimeSlots[i].IsVisible)
							return true;
					}
					return false;
				}
			}
		}
        #endregion DayUIElement.ApptHelper private class

        #region DayUIElement.TimeSlotHelper private class
        private class TimeSlotHelper
        {
            #region Members

            private DayUIElement.ApptHelper[] appts = null;
            private int maxIndex = 0;

            #endregion Members

            #region Methods

            /// <summary>
            /// The array is made on first use. Time slots with no appointments never allocate it.
            /// </summary>
            internal DayUIElement.ApptHelper[] Appts
			{
				// This forces the performance hit to occur only so much as the Appts memeber is actually referenced
				get
				{
					if (appts == null)
						appts = new DayUIElement.ApptHelper[MAX_TIME_SLOT_COLUMNS];

					return appts;
				}
			}

            /// <summary>
            /// The index must be below MAX_TIME_SLOT_COLUMNS. maxIndex only grows, and it starts at
            /// 0 even when the slot is empty.
            /// </summary>
            internal void AddAppt(DayUIElement.ApptHelper appt, int index)
            {
                if (index > maxIndex)
                    maxIndex = index;

                this.Appts[index] = appt;
            }

            /// <summary>
            /// The maximum column used in the time slot.
            /// </summary>
            internal int MaxUsedColumn 
            {
                get
                {
                    return this.maxIndex;
                } 
            }

            /// <summary>
            /// Returns the first unused column. If all columns are used, -1 is returned.
            /// </summary>
            internal int FirstFreeColumn
            {
                get
                {
                    if (appts == null)
                        return 0;

                    // This returns the lowest empty column, not the one after the highest used
                    // column.
                    for (int i = 0; i < DayUIElement.MAX_TIME_SLOT_COLUMNS; i++)
                    {
                        if (appts[i] == null)
                            return i; // the normal exit point (column is free)
                    }
                    
                    return -1; // all columns are occupied
                }
            }
            #endregion Methods

            #region Constructor
            internal TimeSlotHelper()
            {
            } 
            #endregion Constructor
        }
        #endregion DayUIElement.TimeSlotHelper private class
    }
    #endregion DayUIElement
}
