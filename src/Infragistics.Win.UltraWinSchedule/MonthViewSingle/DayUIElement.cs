using System;
using System.Drawing;
using System.Windows.Forms;

using Infragistics.Win.UltraWinSchedule;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	///  Class that represents a day element of the ultramonthviewsingle.
	/// </summary>
	public partial class DayUIElement : UIElement
	{
		/// <summary>
		/// the date for this dayuielement
		/// </summary>
		private DateTime		date;

		/// <summary>
		/// the <see cref="Day"/> instance associated with this DayUIElement
		/// </summary>
		private Day				day;

		/// <summary>
		/// the visible position of this dayuielement, this value
        /// signifies which day of the week this is in zero based terms
		/// </summary>
		private int visiblePosition;

		/// <summary>
		/// the <see cref="Rectangle"/> that bounds this daells multi day activity area
		/// </summary>
		private Rectangle multiDayActivityArea;

		/// <summary>
		/// The <see cref="DayNumberUIElement"/> that displays the day number and buttons that correspond to activities.
		/// </summary>
		private DayNumberUIElement dayNumberElement;

		/// <summary>
		/// Set from outside the element; the layout code here never assigns it, it only asks the
		/// parent week to add an indicator.
		/// </summary>
		private bool moreActivityIndicatorVisible;

		internal DayNumberUIElement GetDayNumberUIElement()
		{
			return this.DayNumberElement;
		}

		/// <summary>
		/// Returns the <see cref="DateTime"/> associated with this DayUIElement. This is the <see cref="DateTime"/> used to create the <see cref="Day"/>
		/// instance that serves as the corresponding <see cref="dataItem"/> of this DayUIElement.
		/// </summary>
		public DateTime Date { get { return this.date; } }

		/// <summary>
		/// Returns the <see cref="Day"/> in the <see cref="IntervalCollection"/> that maps to the <see cref="Date"/> of this day UIElement.
		/// </summary>
		public Day Day { 
			// The Day is created on first access, with the create flag true, and cached, so later
			// reads return the same instance even if the collection changes.
			get { 
				if( this.day == null )
				{	 
					this.day = ((UltraMonthViewSingle)this.Control).CalendarInfo.GetDay( this.date, true );
				}
				return this.day; }
		}

 
		/// <summary>
		/// Implements the UIElementaAs.GetContext method.
		/// </summary>
		/// <param name="type"></param>
		/// <param name="checkParentElements"></param>
		/// <returns></returns>
		public override object GetContext(Type type, bool checkParentElements)
		{
			// Only Day is answered locally. Every other type goes to the parent when allowed and
			// otherwise yields null.
			if ( type == typeof( Day ) )
				return this.Day;

			if ( checkParentElements && this.Parent != null)
				return this.Parent.GetContext(type);
            return null;
		}



		/// <summary>
		/// Method that returns true if the DayUIElement should be returned when searching for the
		/// ancestor day uielement that corresponds to a particular DateTime.
		/// </summary>
		/// <param name="type"></param>
		/// <param name="contexts"></param>
		/// <returns></returns>
		protected override bool ContinueDescendantSearch(Type type, object[] contexts)
		{
			// With no contexts the search always descends, so a contextless lookup can reach any
			// day.
			if( contexts == null )
				return true;

			// Only the first DateTime or Day in contexts decides; later entries are never looked
			// at. Other context types are skipped.
			for( int i = 0; i < contexts.Length; i++ )
			{
				if ( contexts[i] is DateTime )
					return (this.date.Date == ((DateTime)contexts[i]).Date);

				// A cached Day is compared by reference. Before it is created the date is compared
				// instead, so an uncached element still matches.
				if ( contexts[i] is Day ) 
					if( this.day != null )
						return (this.day == contexts[i]);
					else
						return ( ((Day)contexts[i]).Date == this.date.Date );
			}
			// No DateTime or Day among the contexts means the search is not narrowed by this
			// element.
			return true;
		}

		/// <summary>
		/// Passthrough method to the <see cref="Day"/> instance in the <see cref="DaysCollection"/>
		/// associted with this DayUIElement.
		/// </summary>
        public override Infragistics.Shared.ISelectableItem SelectableItem
		{

			get { return this.Day; }
		}

		/// <summary>
		/// Returns the <see cref="Day.VisiblePosition"/> for this DayUIElement's <see cref="Day"/> instance.
		/// The visible position is the postion of this day in the visible week element the day element is a child of.
		/// </summary>
		public int VisiblePosition { get { return this.visiblePosition; } }

		public bool MoreActivityIndicatorVisible 
		{
			get { return this.moreActivityIndicatorVisible; }
			set { this.moreActivityIndicatorVisible = value; }
		}



		/// <summary>
		/// return the visible position of the visible week element this day ui element is a child of.
		/// </summary>
		/// <returns></returns>
        private int GetRow()
		{
			// Assumes the parent is always a WeekUIElement; any other parent throws
			// InvalidCastException here.
			WeekUIElement week = (WeekUIElement)this.Parent;
			return week.VisiblePosition;
		}



		/// <summary>
		/// Returns the resolved border style for the day elements of the control.
		/// </summary>
		public override UIElementBorderStyle BorderStyle
		{
			get
			{
				UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;
				return monthView.GetResolvedBorderStyleDay();
			}
		}

		/// <summary>
		/// Retrieves a <see cref="System.Windows.Forms.Border3DSide"/> value.
		/// </summary>
		/// <remarks>
		/// <para class="body">When the parent <see cref="WeekUIElement"/> allows
		/// adjacent borders to be merged, the sides shared with neighbouring
		/// elements are left out.</para>
		/// </remarks>
		/// <returns>No sides if the border style is none, otherwise a combination of the
		/// <see cref="System.Windows.Forms.Border3DSide"/> values.</returns>
		public override Border3DSide BorderSides 
		{
			get 
			{
				// A style of None returns no sides at all, so the merge rules below never run.
				if(this.BorderStyle == UIElementBorderStyle.None)
					return 0;

				return this.GetBorderSides();
			}
		}

		/// <summary>
		/// Overloaded. Determines whether clipping is to be performed whilst drawing the UI element.
		/// </summary>
		/// <value>A Boolean indicating whether clipping is to be performed whilst drawing the UI element.</value>
		protected override bool		ClipChildren
		{
			// Children may paint outside this element's bounds; turning clipping on would cut off
			// anything laid out past the cell edge.
			get{ return false; }
		}

		/// <summary>
		/// Returns the single <see cref="DayNumberUIElement"/> child element of this <see cref="DayUIElement"/>.
		/// </summary>
		private DayNumberUIElement DayNumberElement
		{
			get
			{
				// Enabled is refreshed on every access, not just on creation, so the min/max date
				// range is re-checked at each layout.
				UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;
				if ( !monthView.CalendarInfo.IsDateEnabled( this.Date ) )
				{
					this.Enabled = false;
				}
				else
					this.Enabled = true;


				// The child is created once and kept, so a tooltip or state on the date label
				// survives repeated layouts.
				if (this.dayNumberElement == null )
				{
					this.dayNumberElement = new DayNumberUIElement( this );

				}

				return this.dayNumberElement;
			}

		}



		/// <summary>
		/// Method that returns the position of the children of the DayuIElement
		/// </summary>
		protected override void PositionChildElements()
		{		
			// Multiplier for the horizontal inset applied to every activity rectangle; with
			// defaultPadding 2, each side shrinks by 2 pixels.
			int offSet = 1;


			// Retrieve a reference to the existing child elements of this element. This is required to maintain an instance of a
			// child element in the event that it is removed from the ChildElement collection. This must be done only when necessary;
			// i.e., when the child element isn't already instantiated or it doesn't exist in the oldElements collection.

			UIElementsCollection	oldElements		  = this.ChildElements;
			
			// When we adopted a pattern of returning a field UIElement and then adding it to the
			// childelements collection, it broke this code since the Verify of the collection would
			// compare the field element to the instantiated element. This is becasue that field is
			// to be instantiated when the childelements are accessed. This was a problem for containers
			// that don't instantiate their child elements at the time they are set and only do it 
			// when necessary such as the ultragrid's grid, header and row scroll regions. Since the code
			// here is when the childelements collection is initialized, it causes problems where the
			// instantiated elements (date number and activity items for this day) are lost. Since this
			// access will cause the childelements collection to be created, we just need to null it
			// first so the second access will cause a new collection to be created. This leaves
			// behind the oldelements collection with hte necessary elements in the list but not
			// part of the collection so we will preserve the tooltip that is showing and any other
			// behavior necessary.
			if ( this.childElementsCollection != null )
				this.childElementsCollection = null;

			// The label has to be added before activities, because GetNextSingleDayActivityArea
			// starts its scan below DayNumberElement.Rect.
			this.DayNumberElement.InitText( this.GetDisplayString() );
			this.ChildElements.Add( this.DayNumberElement );


			
			int	defaultPadding	  = ((UltraMonthViewSingle)(this.Control)).GetDefaultPaddingConst();
			int interActivityPadding = ((UltraMonthViewSingle)(this.Control)).GetInterActivityPaddingConst();
			int dayNumberBorderPadding = ((UltraMonthViewSingle)(this.Control)).GetDayNumberBorderPaddingConst();

			WeekUIElement week = (WeekUIElement)this.Parent; 


			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;
			// "Wj" measures a line holding both an ascender and a descender, so the label height
			// covers the full glyph range.
			Size sizeText = monthView.MeasureString("Wj", this );


			// Height is text height plus DayNumberHeightPadding plus one padding at the top; with
			// text 13, padding 2 and border padding 1, the label is 15 high starting 1 below the
			// inner top.
			this.DayNumberElement.Rect = new Rectangle ( 
				this.RectInsideBorders.Left + dayNumberBorderPadding,
				this.RectInsideBorders.Top + dayNumberBorderPadding,
				this.RectInsideBorders.Width - ( dayNumberBorderPadding * 2 ), 
				sizeText.Height + monthView.DayNumberHeightPadding + dayNumberBorderPadding );


			// When no multi-day activity exists, the whole space below the day number is given
			// to single-day activities.
			if( !this.HasMultiDayActivity() )
				this.multiDayActivityArea = new Rectangle( this.RectInsideBorders.Left,
					this.DayNumberElement.Rect.Bottom,
					this.RectInsideBorders.Width,
					Math.Max( 0, this.RectInsideBorders.Bottom - this.DayNumberElement.Rect.Bottom ) );


			// Passing false means a day that was never created gives null, and then no activities
			// are placed at all.
			Day dayInstance							  = monthView.CalendarInfo.GetDay( this.Date, false ); 
			int newElementHeight					  = 0;

			// add only the most appropriate, single day holiday and subclass
			if( dayInstance != null && monthView.CalendarInfo.Holidays.Count > 0 )
			{
				
				// Check if holiday activity is to be displayed...
				if ( ( monthView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Holidays ) != 0 )
				{
					
					
					// Holidays are placed first, then appointments, then notes; this order decides
					// which items are pushed into overflow when space runs out.
					Holiday holidayInstance			  = null;
					DayUIElement dayUIElement			 = this;
					
					for( int i = 0; i < monthView.CalendarInfo.Holidays.Count; i++ )
					{
						holidayInstance				  = monthView.CalendarInfo.Holidays[i];				
						SingleDayHolidayUIElement dayHolidayUIElement;
						
						// Multi-day and hidden holidays are skipped here; only a holiday whose
						// start date equals this date is placed.
						if ( monthView.IsMultiDayHoliday( holidayInstance ) == false && holidayInstance.Visible )
						{
							// only add it if it falls on the same day as this day
							if( monthView.RemoveTime( this.Date ) == monthView.RemoveTime( holidayInstance.StartDate ) )
							{


								//  Ensure the only children related day activity area are added to this element.
								dayHolidayUIElement = this.GetSingleDayHolidayUIElement( oldElements, holidayInstance );

								// Height comes from the Holiday on the element. A reused element
								// is found by the same holiday, so it matches holidayInstance.
								newElementHeight = monthView.GetHolidayRectHeight( dayHolidayUIElement.Holiday );

								
								// A rectangle shorter than the item means no room left, including
								// the empty rectangle returned when the area is too small.
								Rectangle resultingRectangle	   = this.GetNextSingleDayActivityArea( newElementHeight );


								// There is not enough room left for the element...
								if (resultingRectangle.Height < newElementHeight )
								{
									// On overflow the whole layout stops, so nothing from any
									// later category is placed in this cell.
									week.AddMoreActivityUIElement( dayUIElement ); 

									return;
								}
								else
									resultingRectangle.Inflate( defaultPadding * -1 * offSet, 0 );
								

								// Set the rectangle of the child element for initial positioning.
								dayHolidayUIElement.Rect		      = resultingRectangle;
								
								// A single day item was placed within the area of the element.
								// Add it, and assign it a new temporary, initial rectangle.
								this.ChildElements.Add( dayHolidayUIElement );	
								
								
								
								// When a single-day item is added, this will inherently decrease the
								// area provided to the next day item addition, as shifting downward
								// will be requirred as a result of the proceeding single day
								// item addition.
								this.DecreaseMultiDayActivityAreaHeight( newElementHeight + interActivityPadding );
								
								
							}
						
						}
					
					
					}
				
				
				}
				
			}


			// add only the most appropriate, single day appointment and subclass
			if( dayInstance != null && monthView.CalendarInfo.Appointments.Count > 0 )
			{
				// Check if appointments are to be displayed..
				if ( ( monthView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Appointments ) != 0 )
				{
					
					// Only appointments that pass IsSingleDayAppointment and start on this date
					// are placed; multi-day ones are handled elsewhere.
					Appointment appointmentInstance = null;
					for( int i = 0; i < monthView.CalendarInfo.Appointments.Count; i++ )
					{
						appointmentInstance = monthView.CalendarInfo.Appointments[i];
						
						// Visibility is tested after IsSingleDayAppointment, so a hidden
						// appointment still goes through the date comparisons.
						if ( this.IsSingleDayAppointment( appointmentInstance ) && appointmentInstance.Visible  )
						{
							
							// This is a single-day appointment, as defined by the logic in the IsSingleDayAppointment method
							// only add it if it falls on the same day as this day
							if( monthView.RemoveTime( this.Date ) == monthView.RemoveTime( appointmentInstance.StartDateTime ) )
							{

								//  Ensure the only children related day activity area are added to this element.
								SingleDayAppointmentUIElement singleDayAppointmentElement = this.GetSingleDayAppointmentUIElement( oldElements, appointmentInstance );
								
								
								// The height is read from the appointment itself, unlike holidays,
								// which read it from the element.
								newElementHeight = monthView.GetAppointmentRectHeight( appointmentInstance );
								
								Rectangle resultingRectangle	   = this.GetNextSingleDayActivityArea( newElementHeight );


								// There is not enough room left for the element...
								if (resultingRectangle.Height < newElementHeight )
								{
									// Same early return as for holidays: later appointments and
									// all notes are left out of this cell.
									week.AddMoreActivityUIElement( this ); 

									return;
								}
								else
									resultingRectangle.Inflate( defaultPadding * -1 * offSet, 0 );
								

								// Set the rectangle of the child element for initial positioning.
								singleDayAppointmentElement.Rect =  resultingRectangle;
								
								// A single day item was placed within the area of the element.
								// Add it, and assign it a new temporary, initial rectangle.
								this.ChildElements.Add( singleDayAppointmentElement );	
								
								
								
								// When a single-day item is added, this will inherently decrease the
								// area provided to the next day item addition, as shifting downward
								// will be requirred as a result of the proceeding single day
								// item addition.
								this.DecreaseMultiDayActivityAreaHeight( newElementHeight + interActivityPadding );
								
								
							}
						}
					}
				}
				
			}

			

			// add only the most appropriate, single day note
			if( dayInstance != null && monthView.CalendarInfo.Notes.Count > 0 )
			{
				// Check if notes are to be displayed...
				if ( ( monthView.ActivityDisplayStyle & ActivityDisplayStyleEnum.Notes ) != 0 )
				{

					
					// Notes have no single-day/multi-day split; every visible note dated today is
					// a candidate.
					DayUIElement dayUIElement			 = this;
					Note noteInstance			 = null;
					for( int i = 0; i < monthView.CalendarInfo.Notes.Count; i++ )
					{
						noteInstance					  = monthView.CalendarInfo.Notes[i];
						
						if ( noteInstance.Visible )  
						{

							// only add it if it falls on the same day as this day
							if(  monthView.RemoveTime( this.Date ) == monthView.RemoveTime( noteInstance.Date ) )
							{
								
								//  Ensure the only children related day activity area are added to this element.
								NoteUIElement noteItem			   = this.GetNoteUIElement( oldElements, noteInstance );
								
								// Note elements are never created here. If the month area has no
								// descendant for this note, the note is skipped and takes no
								// space.
								if( noteItem != null )
								{
									
									// The note is given a Rect but is never added to this
									// element's ChildElements, unlike holidays and appointments.
									newElementHeight = monthView.GetNoteRectHeight( noteInstance );
									
									Rectangle resultingRectangle	   = this.GetNextSingleDayActivityArea( newElementHeight );

									// There is not enough room left for the element...
									if (resultingRectangle.Height < newElementHeight )
									{
										// The note may already sit under the week because of
										// earlier overflow handling, so it is taken out of the
										// week's children before returning.
										week.AddMoreActivityUIElement( dayUIElement ); 
										
										// Looked up again on the week, since the element from
										// GetNoteUIElement was found from the month area.
										NoteUIElement tmpNoteItem;

										tmpNoteItem = week.GetDescendant( typeof(NoteUIElement), noteInstance ) as NoteUIElement;

										// remove ui elements that may have been prempted out of the collection because they
										// were first placed in the moreactivityarea collection
										if ( tmpNoteItem != null && week.ChildElements.Contains( tmpNoteItem ) )
											week.ChildElements.Remove( tmpNoteItem );		
										
										return;
									}
									else
										resultingRectangle.Inflate( defaultPadding * -1 * offSet, 0 );


									// Ensure the attributes specific to positioning an element in an edit
									// mode use that mode's specific attributes.
									if ( monthView.EditorInfoProvider.IsActivityInEditMode( noteInstance ) )
									{
										// See if the calculated rectangle height or width is legal for edit 
										// mode of a note. Simple check them up if required

										// Ensure the width is   <=> Note.EditModeRectWidth
										int fittedWidth		          = Math.Max( resultingRectangle.Width, Note.EDIT_MODE_RECT_WIDTH );
										
										// Ensure the height is   <=> Note.EditModeRectHeight
										int fittedHeight			  = Math.Max( resultingRectangle.Height, Note.EDIT_MODE_RECT_HEIGHT );

										// Redefine the rectangle
										resultingRectangle			 = new Rectangle ( resultingRectangle.Left,
																						 resultingRectangle.Top, 
																						 fittedWidth, 
																						 fittedHeight );

										
										// Change the rect height accordingly.
										VerifyNoteUIElementRect( ref resultingRectangle );


									}
									
									// Set the rectangle of the child element for initial positioning.
									noteItem.Rect					    = resultingRectangle;
									
									// When a single-day item is added, this will inherently decrease the
									// area provided to the next day item addition, as shifting downward
									// will be requirred as a result of the proceeding single day
									// item addition.
									this.DecreaseMultiDayActivityAreaHeight( newElementHeight + interActivityPadding );
									
								}
								
							}
						}
					} // end for loop
				}
				
			}
			
		}



		/// <summary>
		/// Allows you to control how the appearance of this element is resolved.
		/// </summary>
		/// <param name="appearance">Appearance data to resolve.</param>
		/// <param name="requestedProps">Flags that indicate the requested properties that are being requested</param>
		protected override void	InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{

			// Appearance is resolved per date by the control, so two elements with the same date
			// always look alike.
			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;
			monthView.ResolveDayAppearance( this.Date, ref appearance, ref requestedProps );

		}

		/// <summary>
		/// Method that returns the DayString based upon the <see cref="DayDisplayStyleEnum"/> styles.
		/// </summary>
		/// <returns>A string representing the day.</returns>
		private string GetDisplayString()
		{
			// Cache the control instead of casting it every time it is needed
			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;

			string displayString  = string.Empty;
			string formatString   = string.Empty;
			string fmtUpdate	  = string.Empty;

			// Full shows month, and maybe year, only on the 1st of a month or on the first cell of
			// the first row; every other cell gets just the day number.
			if (monthView.DayDisplayStyle == DayDisplayStyleEnum.Full)
			{
				// Weekday names are removed from the long date pattern, because the cell shows a
				// date and not a weekday.
				formatString  = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
				
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "dddd", String.Empty, ref formatString );
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "ddd", String.Empty, ref formatString );
				UltraScheduleControlBase.CleanFormatString( ref formatString );

				UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

				// The first visible cell is labelled even when it is not the 1st, so the grid
				// always begins with a month name.
				if ( this.Date.Day == 1 || (this.visiblePosition == 0 && this.GetRow() == 0 ) )
				{
					bool yearShortened = false;

					// On the 1st with a matching YearDisplayStyle the year is kept as two digits;
					// otherwise the year is stripped entirely.
					if ( this.Date.Day == 1 )
					{
						if ( monthView.YearDisplayStyle == YearDisplayStyleEnum.FirstDayOfMonth || ( monthView.YearDisplayStyle == YearDisplayStyleEnum.FirstMonthOfYear && this.Date.Month == 1 )  )
						{
							UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "yyyy", "yy", ref formatString );
							yearShortened = true;
						}
					}

					if ( !yearShortened )
					{
						UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
						UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
					}

					

					#region Fully qualified (1.)
					// The month description is applied to a copy so formatString stays usable for
					// the MMMM to MMM step below.
					fmtUpdate = formatString;  

					monthView.ApplyMonthOfYearDescriptionToFormatString( this.Date , ref fmtUpdate );

					displayString = this.Date.ToString( fmtUpdate );

					// measure it	
					Size formatDims = monthView.MeasureString( displayString, this );

					// First try: full month name. If it does not fit the inner width, the
					// abbreviated month is tried next.
					if ( formatDims.Width <= this.RectInsideBorders.Width )
						return displayString;
					#endregion // Fully qualified (1.)

					#region Abbreviated division of (1.) (2.)

					// attempt to measure it with a shortened month name (2.)
					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "MMMM", "MMM", ref formatString );

					fmtUpdate		 = formatString;

					monthView.ApplyMonthOfYearDescriptionToFormatString( this.Date, ref fmtUpdate );

					displayString = this.Date.ToString(fmtUpdate);

					// measure the string now to see if it fits withnew displayString	
					formatDims  = monthView.MeasureString( displayString, this  );

					// Second try: abbreviated month. If it still does not fit, the day number
					// alone is used.
					if ( formatDims.Width <= this.RectInsideBorders.Width )
						return displayString;
					#endregion // Abbreviated division of (1.) (2.)


					return monthView.GetDayPortionOfDisplayString( this.Date.Day );
				}
				else
					return monthView.GetDayPortionOfDisplayString( this.Date.Day );


			} // end full date type display
			else if (monthView.DayDisplayStyle == DayDisplayStyleEnum.Medium 
				||  monthView.DayDisplayStyle == DayDisplayStyleEnum.Full )
			{
				formatString  = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;

				bool yearShortened = false;

				if ( this.Date.Day == 1  )
				{
					if ( monthView.YearDisplayStyle == YearDisplayStyleEnum.FirstDayOfMonth || ( monthView.YearDisplayStyle == YearDisplayStyleEnum.FirstMonthOfYear && this.Date.Month == 1 )  )
					{
						UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "yyyy", "yy", ref formatString );
						yearShortened = true;
					}
				}

				if ( !yearShortened )
				{
					UltraScheduleControlBase.StripYearPortionFromFormatString( ref formatString );
					UltraScheduleControlBase.CleanFormatString( ref formatString );

					UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );
				}

				// Medium always abbreviates the month and never measures, so a Medium label can be
				// wider than the cell.
				if( monthView.DayDisplayStyle == DayDisplayStyleEnum.Medium )
				{
					formatString = formatString.Replace( "MMMM", "MMM" );
					// once more
					UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "MMMM", "MMM", ref formatString );
				}

				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "dddd", String.Empty, ref formatString );
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString( "ddd", String.Empty, ref formatString );
				UltraScheduleControlBase.StripLiteralsOffEndsOfDateFormatString( ref formatString );

				monthView.ApplyMonthOfYearDescriptionToFormatString( this.Date, ref formatString );
				displayString = this.Date.ToString( formatString );

				return displayString;
			}
			else if (monthView.DayDisplayStyle == DayDisplayStyleEnum.Short )
			{
				return monthView.GetDayPortionOfDisplayString( this.Date.Day );
			}

			return monthView.GetDayPortionOfDisplayString( this.Date.Day );
		}


		/// <summary>
		/// Return the border sides for this day element based on its visible position within the row
		/// structure and what the weekend display style and border style is
		/// </summary>
		/// <returns></returns>
		private Border3DSide GetBorderSides()
		{
			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;

			WeekUIElement parentWeek = (WeekUIElement)this.Parent;

			// Middle is included so that, without merging, all sides including internal ones are
			// drawn.
			Border3DSide mergable = Border3DSide.Bottom | Border3DSide.Left | Border3DSide.Top | Border3DSide.Right | Border3DSide.Middle;
			// Without merging every side is drawn, so neighbouring cells each draw their shared
			// edge.
			if (!parentWeek.CanMergeAdjacentBorders())
				return mergable;

			// The left side is kept only for the first column; every other cell relies on its left
			// neighbour's right side.
			if (this.visiblePosition == 0)
				mergable &= ~Border3DSide.Left;

			// The top is kept only in the first week, so weeks below share the bottom line of the
			// week above. A compressed Sunday has no top.
			if (parentWeek.VisiblePosition == 0 && !this.IsCompressedSunday())
				mergable &= ~Border3DSide.Top;

			// Right is always drawn when merging, so each column supplies the line between itself
			// and the next.
			mergable &= ~Border3DSide.Right;

			// Bottom is dropped in the last week only when the control has no border of its own
			// and the day is not a compressed Saturday, letting the control edge serve as the
			// bottom line.
			if (parentWeek.VisiblePosition != monthView.VisibleWeeks - 1 || 
				monthView.BorderStyle != UIElementBorderStyle.None || this.IsCompressedSaturday())
				mergable &= ~Border3DSide.Bottom;

			return mergable;
		}

		/// <summary>
		/// Return true if the weekend display style is compressed and the day this element represents
		/// is a saturday
		/// </summary>
		/// <returns></returns>
		private bool IsCompressedSaturday()
		{
			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;

			if (monthView.InternalGetWeekendDisplayStyle() == WeekendDisplayStyle.Compressed)
				if (this.Date.DayOfWeek == DayOfWeek.Saturday)
					return true;

			return false;
		}

		/// <summary>
		/// rReturn true if the weekend display style is compressed and the day this element represents
		/// is a sunday
		/// </summary>
		/// <returns></returns>
		private bool IsCompressedSunday()
		{
			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;

			if (monthView.InternalGetWeekendDisplayStyle() == WeekendDisplayStyle.Compressed)
				if (this.Date.DayOfWeek == DayOfWeek.Sunday)
					return true;

			return false;
		}
		/// <summary>
		/// Determines whether the supplied appointment instance is considered a single day appointment
		/// </summary>
		/// <param name="appointment"></param>
		/// <returns>true if the appointment ends at midnight and either has no duration or starts on the previous day,
		/// or if it starts and ends on the date of this element.</returns>
		private bool IsSingleDayAppointment( Appointment appointment )
		{
            // An end of exactly midnight counts as ending the day before, so 09:00 Mon to 00:00
            // Tue is single-day. Such appointments are accepted no matter which date this element
            // shows.
            if (appointment.EndDateTime == appointment.EndDateTime.Date)
            {
                // The appointment ends at 12am...

                if (appointment.StartDateTime == appointment.EndDateTime)
                {
                    // Zero duration. Show it.
                    return true;
                }
                
                if (appointment.EndDateTime.AddDays(-1).Date == appointment.StartDateTime.Date)
                {
                    // The appointment starts on the day before it ends. Show it.
                    return true;
                }
                
                return false;
            }

            // Otherwise the start and end must both be on this element's date; a span across
            // midnight to 01:00 is not single-day.
            if(appointment.StartDateTime.Year == this.Date.Year &&
                appointment.StartDateTime.Month == this.Date.Month &&
                appointment.StartDateTime.Day == this.Date.Day &&
                appointment.EndDateTime.Year == this.Date.Year &&
                appointment.EndDateTime.Month == this.Date.Month &&
                appointment.EndDateTime.Day == this.Date.Day)
            {
                return true;
            }           
       
            return false;
		}

		private bool IsFirstDayOfMultiDayAppointment( Appointment appointment )
		{
            return false;
		}

		private bool IsLastDayOfMultiDayAppointment( Appointment appointment )
		{
            return false;
		}

		/// <summary>
		/// Method that find the next area available for the assignment of a single day activity element,\
		/// and returns it as a rectangle local to this element.
		/// <example>multiDayActivityArea.Bottom - SingleDayHoliday.Height = SingleDayHoliday.Rectangle.Top</example>
		/// </summary>
		/// <returns></returns>
		private Rectangle GetNextSingleDayActivityArea( int height )
		{

			// When the area is shorter than the requested height, this returns an empty
			// rectangle and the caller treats it as overflow.
			if( this.MultiDayActivityArea.Height < height )
				return new Rectangle(0,0,0,0);

			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;


			// When the date has no visible activity, the top of the MultiDayActivityArea
			// is available.
			if ( !monthView.CalendarInfo.DoesDateRangeHaveVisibleActivity( this.Date ) )
			{
				return new Rectangle ( this.MultiDayActivityArea.Left,
					this.MultiDayActivityArea.Top, 
					this.MultiDayActivityArea.Width, 
					height );
			}

			// Without multi-day activity the top of the area is used, without offset for items
			// already placed; stacking comes only from DecreaseMultiDayActivityAreaHeight
			// shrinking the area.
			if( !this.HasMultiDayActivity() )
			{
				return new Rectangle ( this.MultiDayActivityArea.Left,
					this.MultiDayActivityArea.Top, 
					this.MultiDayActivityArea.Width, 
					height );
			}


			// There is multi-day activity here, so walk down the middle of this day looking
			// for a free area that is tall enough.
			WeekUIElement week = (WeekUIElement)this.Parent;

			// Hit tests run down the horizontal centre of the cell, so a multi-day bar that covers
			// only a side portion is not seen.
			int x					 = RectInsideBorders.Left+RectInsideBorders.Width/2;
			
			UIElement element		 = null;
			Point point				 = new Point();
			int numContiguousPixels  = 0;
			int contiguousTop		 = 0;
			int y					 = DayNumberElement.Rect.Bottom + 1;// we add one because we dont want to override the bottom of the number

			while ( y < RectInsideBorders.Bottom )
			{
				point.X			  = x;
				point.Y			  = y;

				// A pixel counts as free only when the topmost element there is this day itself;
				// any child or bar resets the run.
				element			  = monthView.GetControlUIElement().ElementFromPoint( point );
				if ( element is DayUIElement )
				{
					if ( numContiguousPixels == 0 )
						contiguousTop = y;

					numContiguousPixels++;
				}
				else
				{
					numContiguousPixels = 0;
				}

				// The first run of height free pixels wins. The result is moved down by the
				// inter-activity padding, so it may reach past the free run by that amount.
				if (numContiguousPixels >= height )
				{
					// With height 16, padding 2 and a free run starting at y 40, the rectangle
					// spans 42 to 58.
					return new Rectangle( RectInsideBorders.Left, contiguousTop+ monthView.GetInterActivityPaddingConst() /* This will ensure that the object rectangles will not overlap when shifted proportional */, RectInsideBorders.Width, height );
				}

				y++;
			}
			
			// If we didn't find a suitable rectangle, return an empty rect instead of a
			// rectangle that can potentially be outside the bounds of this day
			return new Rectangle( 0, 0, 0, 0 );
			
			
			
		}




		/// <summary>
		/// Method that determines whether or not this day cell has multiday appointments
		/// or multiday holidays.
		/// </summary>
		/// <returns></returns>
		private bool HasMultiDayActivity()
		{

			UltraMonthViewSingle monthView = (UltraMonthViewSingle)this.Control;

			Day dayInstance							  = monthView.CalendarInfo.GetDay( this.Date, false ); 

			// A day that was never created has no activity, so it reports no multi-day activity
			// and the layout gives no room.
			if ( dayInstance == null )
				return false;


			if ( dayInstance != null )
			{
				Appointment appointmentInstance		      = null;
				
				for( AppointmentSubsetEnumerator i = dayInstance.Appointments.GetEnumerator(); i.MoveNext(); )
				{
					appointmentInstance				  = i.Current;
					if ( monthView.IsMultiDayAppointment( appointmentInstance ))
							return true;
				}

			}

			if ( dayInstance != null )
			{
				Holiday holidayInstance		  = null;
				
				for( HolidaySubsetEnumerator i = dayInstance.Holidays.GetEnumerator(); i.MoveNext(); )
				{
					holidayInstance				  = i.Current;
					if ( monthView.IsMultiDayHoliday( holidayInstance ))
						return true;
				}
			}


			return false;
		}

		private SingleDayAppointmentUIElement GetSingleDayAppointmentUIElement( UIElementsCollection oldElements, Appointment appointment )
		{
			// A matching element is taken from the old children and reused, so its state lasts
			// across layouts; otherwise a new one is made.
			SingleDayAppointmentUIElement newElement = UIElement.ExtractExistingElement( oldElements, typeof( SingleDayAppointmentUIElement ), true, appointment ) as SingleDayAppointmentUIElement;
 
			if ( newElement != null )
				return newElement;
            
			return new SingleDayAppointmentUIElement( this, appointment );
		}


		private SingleDayHolidayUIElement GetSingleDayHolidayUIElement( UIElementsCollection oldElements, Holiday holiday )
		{
			SingleDayHolidayUIElement newElement = UIElement.ExtractExistingElement( oldElements, typeof( SingleDayHolidayUIElement ), true, holiday ) as SingleDayHolidayUIElement;
 
			if ( newElement != null )
				return newElement;
            
			return new SingleDayHolidayUIElement( this, holiday );
		}


		private NoteUIElement GetNoteUIElement( UIElementsCollection oldElements, Note note )
		{
			// Assumes the grandparent is a MonthAreaUIElement; otherwise this dereferences null.
			MonthAreaUIElement monthAreaUIElement = this.Parent.Parent as MonthAreaUIElement;
			NoteUIElement instantiatedElement = monthAreaUIElement.GetDescendant( typeof(NoteUIElement), note ) as NoteUIElement;
			return instantiatedElement;
		}

	}
}
