using System;
using System.Drawing;
using System.Drawing.Design;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Security.Permissions;

using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.UltraWinScrollBar;
using System.Runtime.InteropServices;
using Infragistics.Win.UltraWinSchedule.DayView;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// An <see cref="UltraScheduleControlBase"/> control which displays <see cref="Appointment"/>s by one or 
	/// more <see cref="VisibleDay"/>s using a horizontally scrolling format with a vertical time scale. 
	/// </summary>
	public partial class UltraDayView : UltraScheduleControlBase, Infragistics.Shared.IUltraLicensedComponent, ISelectionManager, ISilentTextBoxOwner, IEmbeddableEditorOwner
	{
		#region UI Element Related Stuff

		internal void ResolveDayHeaderAppearance( bool applyTodayHeaderAppearance,
			ref AppearanceData appearance, ref AppearancePropFlags requestedProps )
		{
			// Today Header Apperance.
			// 
			if ( applyTodayHeaderAppearance )
			{
				if ( this.CalendarLook.HasTodayHeaderAppearance )
					this.CalendarLook.TodayHeaderAppearance.MergeData( ref appearance, ref requestedProps );
				
				if ( this.CalendarLook.ViewStyle == ViewStyle.Office2003 && this.ThemesActive )
				{
					if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
					{
						appearance.BackColor = SystemColors.Control;
						requestedProps &= ~AppearancePropFlags.BackColor;
					}

					if ( 0 != ( requestedProps & AppearancePropFlags.BackColor2 ) &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 ) )
					{
						appearance.BackColor2 = Outlook2003Colors.GetTodayHeaderBackColor2( SystemColors.Control );
						requestedProps &= ~AppearancePropFlags.BackColor2;
					}

					if ( 0 != ( requestedProps & AppearancePropFlags.BackGradientStyle ) &&
						!appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle ) )
					{
						appearance.BackGradientStyle = GradientStyle.Vertical;
						requestedProps &= ~AppearancePropFlags.BackGradientStyle;
					}
				}
			}

			// Day Header Apperance.
			// 
			if ( this.CalendarLook.HasDayHeaderAppearance )
				this.CalendarLook.DayHeaderAppearance.MergeData( ref appearance, ref requestedProps );

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackColorAlpha ) &&
					!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColorAlpha ) )
			{
				appearance.BackColorAlpha = Alpha.Opaque;
				requestedProps &= ~AppearancePropFlags.BackColorAlpha;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.BackGradientStyle ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle ) )
			{
				appearance.BackGradientStyle = GradientStyle.None;
				requestedProps &= ~AppearancePropFlags.BackGradientStyle;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColorDisabled ) )
				requestedProps &= ~AppearancePropFlags.ForeColorDisabled; // ignored

			// Use the control's Appearance property.
			// 
			if ( this.HasAppearance )
				this.Appearance.MergeData( ref appearance, ref requestedProps );
			
			// Set default properties if not resolved.
			//
			if ( 0 != ( requestedProps & AppearancePropFlags.TextHAlign ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextHAlign ) )
			{
				appearance.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.TextVAlign ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.TextVAlign ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.ForeColor ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.ForeColor ) )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}
			
			if ( 0 != ( requestedProps & AppearancePropFlags.BackColor ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
			{
				appearance.BackColor = SystemColors.Control;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.FontData ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.FontData ) )
			{
				appearance.FontData.Name = DayHeaderUIElement.FONT_NAME;
				requestedProps &= ~AppearancePropFlags.FontData;
			}

			if ( 0 != ( requestedProps & AppearancePropFlags.SizeInPoints ) &&
				!appearance.HasPropertyBeenSet( AppearancePropFlags.SizeInPoints ) )
			{
				appearance.FontData.SizeInPoints = (float)DayHeaderUIElement.FONT_SIZE;
				requestedProps &= ~AppearancePropFlags.SizeInPoints;
			}
		}
		
		#region TimeSlotDescriptorAreaMetrics

		internal TimeSlotDescriptorAreaMetrics TimeSlotDescriptorAreaMetrics
		{
			get
			{
				if (this.timeSlotDescriptorAreaMetrics == null)
					this.timeSlotDescriptorAreaMetrics = new TimeSlotDescriptorAreaMetrics(this);

				return this.timeSlotDescriptorAreaMetrics;
			}
		}

		#endregion

		#region HeadingAreaHeight

		internal int HeadingAreaHeight
		{
			get 
			{ 
				int heightTotal = this.DayHeaderHeight;
				heightTotal += this.AllDayEventManager.AllDayEventAreaHeight;

				// difference between outside height and total height
				//
				int extraHeight = this.UIElement.RectInsideBorders.Height - heightTotal;
 
				// if our height isn't yet large enough, see
				// if extra height is available to make up the difference
				//
				int minHeight = TimeSlotHeight * MinimumVisibleTimeSlotsResolved;

				// This is the minimum amount of space needed to show all time slots
				int neededSpace = TotalTimeSlots * TimeSlotHeight;

				// When every slot fits, the surplus beyond all slots goes to the heading area, so
				// the slot area is exactly TotalTimeSlots high.
				if (extraHeight > neededSpace)
				{
					// we have enough room to show all of the timeslots
					// and calculating this first is better, since it will take up the
					// leftover amount at the top
					heightTotal += (extraHeight - neededSpace);
					extraHeight = neededSpace;
				}

				// Below the minimum visible slot count, the all-day area is treated as its default
				// height so the slots keep as much room as possible.
				if (minHeight > 0 && extraHeight < minHeight)
				{
					// Compare heights and generate new heightTotal with respect to
					// the minimum height
					//
					int newHeightTotal = this.DayHeaderHeight + DEFAULT_ALL_DAY_EVENT_AREA_HEIGHT;
					int tempExtraHeight = this.UIElement.RectInsideBorders.Height - newHeightTotal;

					if (tempExtraHeight <= minHeight)
					{
						// With too little room even for the minimum, only the partial-slot
						// remainder goes to the heading, so no slot is cut off at the bottom.
						heightTotal = tempExtraHeight % TimeSlotHeight + newHeightTotal;
					}
					else
						heightTotal = tempExtraHeight - minHeight + newHeightTotal;
				}
				else if (extraHeight < TimeSlotHeight)
				{
					// The total height of the height and all day event area + extra height
					// is all we can fit, so assign it as that
					//
					heightTotal += extraHeight;
				}
				else
				{
					// more than one time slot is left, so we can be sure that the amount
					// left will not contain a portion of a row
					//
					heightTotal += extraHeight % TimeSlotHeight;
				}

				return heightTotal;
			}
		}

		#endregion

		#region TimeSlotsPerDescriptor
		/// <summary>
		/// The number of time slots per descriptor is based upon the time slot interval's 
		/// value.
		/// </summary>
		internal int TimeSlotsPerDescriptor
		{
			// Assumes the TimeSlotInterval enum value is the interval in minutes and divides 60
			// evenly; 15 gives 4 slots per hour descriptor and 60 gives 1.
			get { return 60 / (int)this.timeSlotInterval; }
		}
		#endregion

		#region TimeSlotHeight
		/// <summary>
		/// The height of a time slot in pixels.
		/// </summary>
		internal int TimeSlotHeight
		{
			get
			{
				// If dirty bit is set, recalculate the heights
				//
				if (this.timeSlotHeightDirty && !this.inTimeSlotHeight_get)
				{
					this.inTimeSlotHeight_get = true;

					float fFontSizePts			= AppointmentUIElement.FONT_SIZE;
					string FONT_NAME			= "";

					if ( this.CalendarLook.HasAppointmentAppearance )
					{
						if ( this.CalendarLook.AppointmentAppearance.FontData.SizeInPoints > fFontSizePts )
							fFontSizePts = this.CalendarLook.AppointmentAppearance.FontData.SizeInPoints;

						if ( 0 == FONT_NAME.Length && this.CalendarLook.AppointmentAppearance.FontData.Name != null )
							FONT_NAME = this.CalendarLook.AppointmentAppearance.FontData.Name;
					}

					// Check the control's Appearance property.
					// 
					if ( this.HasAppearance )
					{
						if ( this.Appearance.FontData.SizeInPoints > fFontSizePts )
							fFontSizePts = this.Appearance.FontData.SizeInPoints;

						if ( 0 == FONT_NAME.Length && this.Appearance.FontData.Name != null )
							FONT_NAME = this.Appearance.FontData.Name;
					}

					if ( 0 == FONT_NAME.Length )
						FONT_NAME = AppointmentUIElement.FONT_NAME;

					AppearanceData appDataDummy = new AppearanceData( );
					Size size;
					try
					{
						// Only the largest point size wins, but the first non-empty font name
						// wins: the appointment appearance is checked before the control's
						// Appearance.
						using ( Font f = new Font( FONT_NAME, fFontSizePts ) )
							size = MeasureString( appDataDummy, f, "Wy" );
					}
					catch
					{
						// If for instance an user specifies an invalid font name then
						// time slot height calculation causes an exception. In that
						// case just use the Tahoma font insted of crashing.
						//
						using ( Font f = new Font( "Tahoma", fFontSizePts ) )
							size = MeasureString( appDataDummy, f, "Wy" );
					}
					
					// 5 for padding
					this.timeSlotHeight = size.Height + 5;

					// The hour label in the descriptor column must fit within one descriptor's
					// span of slots, plus 4 px. Example: a 30 px hour label with 15-minute slots
					// (4 per descriptor) forces slots to at least (30 + 4) / 4 = 8 px when the
					// font gives less.
					if ( this.TimeSlotDescriptorAreaMetrics.HourSize.Height + 4 
						> ( this.timeSlotHeight * this.TimeSlotsPerDescriptor ) )
					{
						this.timeSlotHeight = ( this.TimeSlotDescriptorAreaMetrics.HourSize.Height + 4 )
							/ this.TimeSlotsPerDescriptor;
					}
					
					this.timeSlotHeightDirty = false;
					this.inTimeSlotHeight_get = false;

					// Cache the last calculated time slot height.
					//
					this.calculatedTimeSlotHeight = this.timeSlotHeight;
				}

				// Resize the time slot height according to the height of the control.
				//
				if ( null != this.UIElement )
				{
					// The heading height is recomputed here rather than read from
					// HeadingAreaHeight, which itself calls TimeSlotHeight; using it would
					// recurse.
					int headingAreaHeight = this.DayHeaderHeight + this.AllDayEventManager.AllDayEventAreaHeight;
					int desiredHeight = this.TotalTimeSlots * this.calculatedTimeSlotHeight + headingAreaHeight;
					int totalOutsideHeight = this.UIElement.RectInsideBorders.Height;
					
					// Time slots only grow to fill spare height, never shrink below the font-based
					// height. Example: 48 slots at 18 px plus a 40 px heading needs 904 px; in a
					// 1000 px client area each slot becomes (1000 - 40) / 48 = 20 px.
					if ( desiredHeight < totalOutsideHeight )
						this.timeSlotHeight = ( totalOutsideHeight - headingAreaHeight ) / this.TotalTimeSlots;
				}

				return this.timeSlotHeight;
			}
		}

		internal int TimeSlotDescriptorHeight
		{
			get { return this.TimeSlotHeight * this.TimeSlotsPerDescriptor;}
		}
		#endregion	

		#region TotalTimeSlots

		/// <summary>
		/// One descriptor per hour over 24 hours; 15-minute slots give 4 * 24 = 96 slots.
		/// </summary>
		internal int TotalTimeSlots { get { return this.TimeSlotsPerDescriptor * 24; } }

		#endregion

		#region TotalVisibleTimeSlots

		/// <summary>
		/// The total time slots that are visible in the current view based upon the height of 
		/// the control.
		/// </summary>
		internal int TotalVisibleTimeSlots
		{
			get
			{
				int height = this.TimeSlotDescriptorAreaMetrics.Height;
				if (height == 0)
					return 0;

				int total = height / this.TimeSlotHeight;

				// Cannot show more than the total number available
				//
				total = Math.Min(total, this.TotalTimeSlots);

				return total;
			}
		}
		#endregion

		#region TotalVisibleTimeSlotDescriptors
		/// <summary>
		/// The number of time slot descriptors visible at the current time.
		/// </summary>
		internal int TotalVisibleTimeSlotDescriptors
		{
			get
			{
				int height = this.TimeSlotDescriptorAreaMetrics.Height;
				if (height == 0)
					return 0;

				int total = 0;

				// Deal first with first visible time slot. If it's not
				// the first descriptor, subtract what's not visible from
				// the descriptor area.
				//
				int first = this.GetTimeSlotPositionInDescriptor(this.firstVisibleTimeSlotIndex);
				// A partially shown first hour still counts as one descriptor; only its visible
				// slots are taken from the remaining height.
				if (first != 0)
				{
					total++;
					height -= (this.TimeSlotsPerDescriptor - first) * this.TimeSlotHeight;
				}

				// Deal now with last visible time slot. If it's not the last
				// descriptor, subtract what's not visible from the descriptor area.
				//
				int last = this.GetTimeSlotPositionInDescriptor(this.LastVisibleTimeSlotIndex);
				// Likewise for a partially shown last hour, whose visible slots run from 0 to
				// last.
				if (last != (this.TimeSlotsPerDescriptor - 1) )
				{
					total++;
					height -= (last+1) * this.TimeSlotHeight;
				}

				// Add up the descriptors for what's remaining in the area
				//
				total += height / this.TimeSlotDescriptorHeight;

				// Cannot show more than the total number available
				//
				total = Math.Min(total, this.TotalTimeSlots);

				return total;
			}
		}

		#endregion	
		
		#region FirstVisibleTimeSlotIndex

		/// <summary>
		/// The index of the first visible time slot.
		/// </summary>
		/// <seealso cref="TimeSlots"/>
		internal int FirstVisibleTimeSlotIndex
		{
			get
			{
				// The stored index is clamped on read because a resize can lower the largest
				// allowed index without going through the setter.
				if (this.firstVisibleTimeSlotIndex > this.LargestAllowableFirstVisibleTimeSlotIndex)
					this.firstVisibleTimeSlotIndex = this.LargestAllowableFirstVisibleTimeSlotIndex;

				return this.firstVisibleTimeSlotIndex;
			}
			set
			{
				if (value != this.firstVisibleTimeSlotIndex)
				{
					// When a new value is being set, resolve it.
					//
					int resolved;

					if (value < 0)
					{
						resolved = 0;
					}
					else if (value > this.LargestAllowableFirstVisibleTimeSlotIndex)
					{
						resolved = LargestAllowableFirstVisibleTimeSlotIndex;
					}
					else
						resolved = value;

					// Fire BeforeScroll event unless initializing
					//
					BeforeDayViewScrollEventArgs e = new BeforeDayViewScrollEventArgs(this.TimeSlots[resolved]);

					if ( !this.initializing )
						this.FireEvent( DayViewEventIds.BeforeScroll, e );

					// Only scroll if it's not cancelled or we are initializing
					//
					if ( ! e.Cancel || this.initializing )
					{
						this.firstVisibleTimeSlotIndex = resolved;

						// Since the position of these may have changed
						//
						this.UIElement.DirtyChildElements( false );
						// Clip rect changes if this property changes, so force
						// a complete repaint.
						//
						this.UIElement.Invalidate( true );

						// Fire AfterScroll event
						if ( !this.initializing )
						{
							AfterDayViewScrollEventArgs e2 = new AfterDayViewScrollEventArgs( this.TimeSlots[this.firstVisibleTimeSlotIndex] );
							this.FireEvent( DayViewEventIds.AfterScroll, e2 );
						}

						// An in-place edit survives the scroll only while its appointment stays
						// visible, in the all-day area or in the time slots; otherwise the edit
						// ends.
						if ( this.InPlaceApptEditManager.EditInProgress )
						{
							if ( this.DisplayAppointmentInAllDayEventArea( this.InPlaceApptEditManager.Appointment ) )
								return;
							else if ( this.IsAppointmentInView( this.InPlaceApptEditManager.Appointment, this.InPlaceApptEditManager.AppointmentDate ) )
								return;
							
							this.InPlaceApptEditManager.EndCurrentEdit(true);
						}
					}
				}
			}
		}

		#endregion
		#region LastVisibleTimeSlotIndex

		/// <summary>
		/// Returns the index of the last visible time slot.
		/// </summary>
		/// <seealso cref="TimeSlots"/>
		internal int LastVisibleTimeSlotIndex
		{
			get
			{
				// This reads the field directly, not the clamping property, so it can point past
				// the end until the field is clamped.
				return (this.firstVisibleTimeSlotIndex + this.TotalVisibleTimeSlots - 1);
			}
		}
				#endregion LastVisibleTimeSlotIndex
        
		#region LargestAllowableFirstVisibleTimeSlotIndex

		/// <summary>
		/// Returns the largest valid index for the first visible time slot.
		/// </summary>
		/// <seealso cref="TimeSlots"/>
		internal int LargestAllowableFirstVisibleTimeSlotIndex
		{
			get
			{
				// Keeps the last page of slots full. Example: 96 slots with 20 visible gives 76;
				// with nothing visible the first term caps it at 95.
				return Math.Min(this.TotalTimeSlots - 1, this.TotalTimeSlots-this.TotalVisibleTimeSlots);
			}
		}
				#endregion LargestAllowableFirstVisibleTimeSlotIndex
        
		#endregion UI Element Related Stuff
 
		#region TimeSlotDescriptorSmallFont
		
		internal Font TimeSlotDescriptorSmallFont
		{
			get
			{
				FontStyle fs = FontStyle.Regular;

				if (Infragistics.Win.UltraWinSchedule.DayView.TimeSlotDescriptorUIElement.SMALL_FONT_BOLD == DefaultableBoolean.True)
					fs |= FontStyle.Bold; 
				if (Infragistics.Win.UltraWinSchedule.DayView.TimeSlotDescriptorUIElement.SMALL_FONT_ITALIC== DefaultableBoolean.True)
					fs |= FontStyle.Italic; 
				if (Infragistics.Win.UltraWinSchedule.DayView.TimeSlotDescriptorUIElement.SMALL_FONT_STRIKEOUT== DefaultableBoolean.True)
					fs |= FontStyle.Strikeout; 
				if (Infragistics.Win.UltraWinSchedule.DayView.TimeSlotDescriptorUIElement.SMALL_FONT_UNDERLINE== DefaultableBoolean.True)
					fs |= FontStyle.Underline; 

				// A new Font is built on every read; the caller owns it and should dispose it.
				Font small = new Font(Infragistics.Win.UltraWinSchedule.DayView.TimeSlotDescriptorUIElement.SMALL_FONT_NAME, Infragistics.Win.UltraWinSchedule.DayView.TimeSlotDescriptorUIElement.SMALL_FONT_SIZE, fs );

				return small;
			}
		}
		#endregion

		#region Properties

		#region NeedScrollBar

		/// <summary>
		/// Specifies whether the day view requires a ScrollBar.
		/// </summary>
		/// <remarks>
		/// <p class="note">Note:</p> This property is read-only.
		/// <p class="body">Retrieves a value indicating whether the Control will show the TimeSlots scrollbar.</p>
		/// </remarks>
		internal bool NeedScrollBar
		{
			get
			{
				if (!this.ScrollbarVisible)
					return false;
				else
					return (this.TotalVisibleTimeSlots < this.TotalTimeSlots);
			}
		}

		#endregion // NeedScrollBar

		#region ScrollBarWidth

		internal int ScrollBarWidth
		{
			get
			{
				// ConfigureScrollBar runs first so scrollBar reflects the current layout before
				// its presence is tested.
				this.ConfigureScrollBar();

				if ( null != this.scrollBar )
					return SystemInformation.VerticalScrollBarWidth;

				// ScrollBarWidth returns 0 when there is no scrollbar.
				//
				return 0;
			}
		}

		#region ScrollBar

		/// <summary>
		/// Accesses the calendar's scrollbar after configuring it.
		/// </summary>
		internal Infragistics.Win.UltraWinScrollBar.ScrollBarInfo ScrollBar
		{
			get
			{
				this.ConfigureScrollBar();
				return this.scrollBar;
			}
		}

		#endregion ScrollBar

		#endregion // ScrollBarWidth
		
		#region DayWidth

		#region DayAreaHeight
		/// <summary>
		///	The height of the area where all days are contained.
		/// </summary>
		internal int DayAreaHeight
		{
			get { return this.TimeSlotDescriptorAreaMetrics.Height; }
		}
		#endregion DayAreaHeight

		#region DayAreaWidth
		/// <summary>
		/// The width of the area where the visible days are contained.
		/// </summary>
		internal int DayAreaWidth
		{
			get
			{
				return this.UIElement.RectInsideBorders.Width
					- this.ScrollBarWidth
					- this.TimeSlotDescriptorAreaMetrics.ContainerWidth;
			}
		}
		#endregion DayAreaWidth
		#endregion DayWidth

		#region HeadingAreaWidth
		/// <summary>
		/// The width of the area directly above the day area.
		/// </summary>
		internal int HeadingAreaWidth
		{
			get
			{
				return this.DayAreaWidth;
			}
		}
		#endregion

		#region DayHeaderHeight
		/// <summary>
		/// The height of a day header.
		/// </summary>
		internal int DayHeaderHeight
		{
			get
			{
				if (this.dayHeaderHeightDirty)
				{
					float fFontSizePts		= DayHeaderUIElement.FONT_SIZE;
					string FONT_NAME		= "";

					// look for day header appearance information
					// overriding the default font and size values.
					if ( this.CalendarLook.HasDayHeaderAppearance )
					{
						if ( this.CalendarLook.DayHeaderAppearance.FontData.SizeInPoints > fFontSizePts )
							fFontSizePts = this.CalendarLook.DayHeaderAppearance.FontData.SizeInPoints;

						if ( 0 == FONT_NAME.Length && this.CalendarLook.DayHeaderAppearance.FontData.Name != null )
							FONT_NAME = this.CalendarLook.DayHeaderAppearance.FontData.Name;
					}

					// Check the control's Appearance property.
					// 
					if ( this.HasAppearance )
					{
						if ( this.Appearance.FontData.SizeInPoints > fFontSizePts )
							fFontSizePts = this.Appearance.FontData.SizeInPoints;

						if ( 0 == FONT_NAME.Length && this.Appearance.FontData.Name != null )
							FONT_NAME = this.Appearance.FontData.Name;
					}

					if ( 0 == FONT_NAME.Length )
						FONT_NAME = DayHeaderUIElement.FONT_NAME;

					Font font = new Font(FONT_NAME, fFontSizePts);
					
					Size size = MeasureString(default(Infragistics.Win.AppearanceData), font, "Wy");
					font.Dispose();

					// Office2003 headers use 2 px of padding instead of 4, giving a shorter header
					// from the same font.
					int vertAdjustment = this.CalendarLook.ViewStyle == ViewStyle.Office2003 ? 2 : 4;
					this.dayHeaderHeight = size.Height + vertAdjustment;

					this.dayHeaderHeightDirty = false;
				}

				return this.dayHeaderHeight;
			}
		}
		#endregion DayHeaderHeight

		#region ReminderImage
		/// <summary>
		/// Used to represent a reminder within the calendar
		/// </summary>
		internal System.Drawing.Image ReminderImage
		{
			get
			{
				if (this.reminderImage == null)
				{
					System.Type type = typeof(UltraDayView);
					// The resource name is resolved relative to the UltraDayView type's namespace,
					// so the icon must be embedded beside this type.
					Stream s = type.Module.Assembly.GetManifestResourceStream(type, "bell.ico");
					Icon bell = new Icon(s);
					// The bitmap copy is kept; the icon and stream can be released once it is
					// made.
					this.reminderImage = bell.ToBitmap();
					bell.Dispose();
					s.Close();
				}
				return this.reminderImage;
			}
		}
		#endregion ReminderImage

		#region MoreItemsUpImage
		/// <summary>
		/// Image used to indicate there are more items available (up).
		/// </summary>
		internal System.Drawing.Image MoreItemsUpImage
		{
			get
			{
				if ( this.moreItemsUpImage == null )
				{
					this.moreItemsUpImage = MoreActivityIndicator.GetMoreActivityIndicator(false /* down */);
				}

				return this.moreItemsUpImage;
			}
		}
		#endregion //MoreItemsUpImage

		#region MoreItemsDownImage
		/// <summary>
		/// Image used to indicate there are more items available (down).
		/// </summary>
		internal System.Drawing.Image MoreItemsDownImage
		{
			get
			{
				if ( this.moreItemsDownImage == null )
				{
					this.moreItemsDownImage = MoreActivityIndicator.GetMoreActivityIndicator( true /* down */ );
				}

				return this.moreItemsDownImage;
			}
		}
		#endregion //MoreItemsDownImage

		#region ShowMoreItemsUpIndicator
		/// <summary>
		/// Used within a select so we can indicate that we need an up arrow during a select.
		/// </summary>
		internal bool ShowMoreItemsUpIndicator
		{
			get { return this.showMoreItemsUpIndicator; }
			set { this.showMoreItemsUpIndicator = value; }
		}
		#endregion //ShowMoreItemsUpIndicator

		#region ShowMoreItemsDownIndicator
		/// <summary>
		/// Used within a select so we can indicate that we need a down arrow during a select.
		/// </summary>
		internal bool ShowMoreItemsDownIndicator
		{
			get { return this.showMoreItemsDownIndicator; }
			set { this.showMoreItemsDownIndicator = value; }
		}
		#endregion //ShowMoreItemsDownIndicator
		
		#region AllDayEventManager
		/// <summary>
        /// Holds all-day event information
        /// </summary>
		internal AllDayEventManager AllDayEventManager
		{
			get 
			{
				return this.allDayEventManager;
			}
		}
		#endregion //AllDayEventManager
		
		#region AppointmentResizeData
		/// <summary>
		/// Stores the data for resizing an appointment.
		/// </summary>
		internal AppointmentResizeData AppointmentResizeData
		{
			get 
			{ 
				if ( null == this.apptResizeData )
					this.apptResizeData = new AppointmentResizeData();
				
				return this.apptResizeData;
			}
		}
		#endregion //AppointmentResizeData

		#region DragCursor

		internal System.Windows.Forms.Cursor DragCursor
		{
			get
			{
				if ( this.dragCursor == null )
				{
					// this embedded resource name is case sensitive and does not include
					// any namespace info
					System.Type type = typeof(UltraDayView);
					Stream s	= type.Module.Assembly.GetManifestResourceStream(type, "DRAGMOVE.CUR");


					// The stream is closed right after the cursor is built, so the cursor must not
					// need the stream afterwards.
					this.dragCursor = new System.Windows.Forms.Cursor( s );
					s.Close();
				}

				return this.dragCursor;
			}
		}
		#endregion //DragCursor

		#region DragPlusCursor
		internal System.Windows.Forms.Cursor DragPlusCursor
		{
			get
			{
				if ( this.dragPlusCursor == null )
				{
					// this embedded resource name is case sensitive and does not include
					// any namespace info
					System.Type type = typeof(UltraDayView);
					Stream s	= type.Module.Assembly.GetManifestResourceStream(type, "DragMovePlus.cur");


					this.dragPlusCursor = new System.Windows.Forms.Cursor( s );
					s.Close();
				}

				return this.dragPlusCursor;
			}
		}
		#endregion //DragPlusCursor

		#region AppointmentDragData
		/// <summary>
		/// Stores information about where the drag operation started.
		/// </summary>
		internal AppointmentDragData AppointmentDragData
		{
			get{ return this.appointmentDragData; }
			set{ this.appointmentDragData = value; }
		}
		#endregion //AppointmentDragData

		#region ToolTip

		/// <summary>
		/// Tool tip property.
		/// </summary>
		internal ToolTip ToolTip
		{
			get
			{
				if ( null == this.toolTip )
					this.toolTip = new ToolTip( this );

				return this.toolTip;
			}
		}

		#endregion // ToolTip

		#region InPlaceApptEditManager
		internal InPlaceApptEditManager InPlaceApptEditManager
		{
			get
			{
				if(inPlaceApptEditManager == null)
					inPlaceApptEditManager = new InPlaceApptEditManager(this);

				return inPlaceApptEditManager;
			}
		}
		#endregion

		#endregion // Properties

		#region Methods

		#region DisplayAppointmentDialog

		internal void DisplayAppointmentDialog( bool allDayEvent, DateTime startTime )
		{
			// The default appointment length is one time slot.
			//
			int minutes = 30;

			switch ( this.TimeSlotInterval )
			{
				case TimeSlotInterval.FiveMinutes:
					minutes = 5;
					break;
				case TimeSlotInterval.SixMinutes:
					minutes = 6;
					break;
				case TimeSlotInterval.TenMinutes:
					minutes = 10;
					break;
				case TimeSlotInterval.FifteenMinutes:
					minutes = 15;
					break;
				case TimeSlotInterval.ThirtyMinutes:
					minutes = 30;
					break;
				case TimeSlotInterval.SixtyMinutes:
					minutes = 60;
					break;
			}

			DateTime endTime = startTime.AddMinutes( minutes );

			this.DisplayAppointmentDialog( allDayEvent, startTime, endTime );
		}

		internal void DisplayAppointmentDialog( bool allDayEvent, DateTime startTime, DateTime endTime )
		{
			this.CalendarInfo.DisplayAppointmentDialog( startTime, endTime, allDayEvent );
		}

		#endregion // DisplayAppointmentDialog

		#endregion // Methods

		#region Event Handling & Notifications
		internal bool DoubleClickReceived { get { return this.doubleClickReceived; } set { this.doubleClickReceived = value; } }
		#endregion // Event Handling & Notifications

		#region ISelectionManager Implementation

		#region ISelectionManager.ActivateItem

		bool Infragistics.Win.UltraWinSchedule.ISelectionManager.ActivateItem( Infragistics.Shared.ISelectableItem item )
		{
			Appointment appt = item as Appointment;
			// Focus is not taken while the appointment is being edited, so the editor keeps the
			// keyboard.
			bool editAppointmentActive = null != appt && EditorInfoProvider.IsActivityInEditMode( appt ); 

			// If the item is not null, make sure we have focus
			if (null != item && false == this.Focused && false == editAppointmentActive)
			{
				try
				{
					System.Security.Permissions.UIPermission perm = null;

					// The UIPermission is asserted only when this type shares the library's public
					// key; it is reverted right after Focus so the elevated permission doesn't
					// last.
					if ( Infragistics.Shared.DisposableObject.HasSamePublicKey( this.GetType() ) )
					{
						perm = new System.Security.Permissions.UIPermission( System.Security.Permissions.UIPermissionWindow.AllWindows );
						perm.Assert();
					}
					this.Focus();
					if ( null != perm )
						System.Security.CodeAccessPermission.RevertAssert();
				}
				catch
				{
					// Dont do anything
				}
			}

			// Always false: activation only moves focus here and never marks the item active.
			return false;
		}
		
		#endregion // ISelectionManager.ActivateItem
		
		#region ISelectionManager.ClearInitialSelection

		void Infragistics.Win.UltraWinSchedule.ISelectionManager.ClearInitialSelection( )
		{
		}
		
		#endregion // ISelectionManager.ClearInitialSelection
		
		#region ISelectionManager.EnterSnakingMode

		void Infragistics.Win.UltraWinSchedule.ISelectionManager.EnterSnakingMode( Infragistics.Shared.ISelectableItem item )
		{
			// Do nothing
		}

		#endregion // ISelectionManager.EnterSnakingMode
		
		#region ISelectionManager.DoDragScrollVertical

		void Infragistics.Win.UltraWinSchedule.ISelectionManager.DoDragScrollVertical( int timerInterval )
		{
			// Get control's mouse coordinates
			System.Drawing.Point MouseLoc = this.PointToClient(System.Windows.Forms.Cursor.Position);

			DayAreaUIElement timeSlotContainer = this.UIElement.GetDescendant(typeof(DayAreaUIElement)) as DayAreaUIElement;
 
			bool shouldScroll = false;
			// The top band is one slot high at the top of the day area; any point below it scrolls
			// down while slots remain below the view.
			if (MouseLoc.Y < (timeSlotContainer.Rect.Top + this.TimeSlotHeight) )
			{
				// Scrolling up
				//
				if ( this.FirstVisibleTimeSlotIndex > 0 )
				{
					this.ScrollBy(-1);
					shouldScroll = true;
				}

			}
			else if ( this.LastVisibleTimeSlotIndex < (this.TotalTimeSlots - 1) )
			{
				// Scrolling down
				//
				this.ScrollBy(1);
				shouldScroll = true;
			}

			// Perform the drag now
			//
			if ( shouldScroll && null != this.timeSlotPivot && null == this.appointmentDragData )
			{
				if ( this.selectingTimeSlots || this.AppointmentResizeData.Resizing )
				{
					SelectableTimeSlot location = (SelectableTimeSlot)this.TimeSlotNearestPoint(MouseLoc, false).SelectableItem;

					if ( null != location )
					{
						ISelectionStrategy selectionStrategy = new SelectionStrategyContiguous((ISelectionManager)this);

						if ( this.selectingTimeSlots )
							location.Type = SelectableTimeSlotType.TimeSlotSelection;
						else
							location.Type = SelectableTimeSlotType.AppointmentResizing;

						// Pass in true for extendSelection parameter.
						//
						selectionStrategy.ProcessKeyBoardItem( location, true, false );
					}
				}
			}
		}

		#endregion // ISelectionManager.DoDragScrollVertical
		
		#region ISelectionManager.DoDragScrollHorizontal

		void ISelectionManager.DoDragScrollHorizontal( int timerInterval )
		{
			// Do nothing as the Day View only has vertical scroll bar.
		}
		#endregion // ISelectionManager.DoDragScrollHorizontal

		#region ISelectionManager.DoesDragNeedScrollVertical

		bool Infragistics.Win.UltraWinSchedule.ISelectionManager.DoesDragNeedScrollVertical( System.Drawing.Point MouseLoc, ref int nTimerInterval )
		{
			// && binds tighter than ||, so the pivot test applies only to time-slot selection;
			// dragging or resizing scrolls without a pivot.
			if ( null != this.timeSlotPivot && this.selectingTimeSlots || 
				null != this.appointmentDragData || this.AppointmentResizeData.Resizing ) 
			{
				DayAreaUIElement timeSlotContainer = this.UIElement.GetDescendant(typeof(DayAreaUIElement)) as DayAreaUIElement;
				Rectangle top = this.UIElement.RectInsideBorders;
				top.Width -= this.ScrollBarWidth;
 
				top.Y = timeSlotContainer.RectInsideBorders.Y;
				top.Height = this.TimeSlotHeight;

				Rectangle bottom = this.UIElement.RectInsideBorders;
				bottom.Width -= this.ScrollBarWidth;
 
				bottom.Y = timeSlotContainer.RectInsideBorders.Bottom - this.TimeSlotHeight;
				bottom.Height = this.TimeSlotHeight;

				if ( ( top.Contains(MouseLoc) && this.FirstVisibleTimeSlotIndex != 0 ) || 
					( bottom.Contains(MouseLoc) && this.LastVisibleTimeSlotIndex != (this.TotalTimeSlots-1) ) )
				{
					// A 10 ms repeat interval drives the auto-scroll while the mouse stays in an
					// edge band.
					nTimerInterval = 10;

					return true;
				}
			}

			return false;
		}

		bool ISelectionManager.DoesDragNeedScrollHorizontal( System.Drawing.Point MouseLoc, ref int nTimerInterval )
		{
			// Do nothing as the Day View can not scroll horizontally
			return false;
		}
		
		#endregion

		#region ISelectionManager.OnMouseUp

		void Infragistics.Win.UltraWinSchedule.ISelectionManager.OnMouseUp( ref MouseMessageInfo msginfo )
		{
			// If for some reason were not doing anything in these directions,
			// null out the pivots for safe measure.
			//
			this.lastTimeSlotSelectedViaDrag = null;
			this.selectingTimeSlots = false;

			// Stop any resizing on this UI Element
			//
			this.AppointmentResizeData.EndResize();

			// If they have not dragged or done anything, selecting the appointment,
			// then this means that they clicked on the appointment, so, put it 
			// in edit mode.
			//
			if ( this.selectAppointmentReceived ) // By-product of doing down message and not doing anything
			{
				// A plain click on a single selected appointment, with no drag, starts in-place
				// editing.
				if ( !this.appointmentsWereDragged && this.CalendarInfo.SelectedAppointments.Count == 1 )
				{
					// If they clicked in the proper area, then do 
					// an edit
					//
					Point location = new Point(msginfo.X, msginfo.Y); // Get location to look for
					
					// Get the day nearest the mouse click
					//
					DayUIElement dayViewUIElement = this.DayNearestPoint(location);
                
					if ( null != dayViewUIElement )
					{
						// Check if the appointment that was clicked is in PivotAppointment
						Appointment appointment = this.appointmentPivot;
					
						if (appointment == null)
							appointment = this.CalendarInfo.SelectedAppointments[0];
				
						// Scrolling first makes sure the appointment element can be found under
						// the click point.
						bool scrolled = this.ScrollAppointmentIntoView( appointment, dayViewUIElement.Date); // passing in dayViewUIElement.Date, needed for AllDayEvents
						UIElement clickedElem = this.GetAppointmentUIElementFromPoint(location);
                
						if ( null != clickedElem )
						{
							// All-day elements are matched by exact type; any other element here
							// is taken to be an AppointmentUIElement.
							if(clickedElem.GetType() == typeof(AllDayEventUIElement))
							{
								appointment = this.appointmentPivot;
				
								if ( appointment == null )
									appointment = this.CalendarInfo.SelectedAppointments[0];

								this.InPlaceApptEditManager.StartEdit(appointment, dayViewUIElement.Date, true);
							}
							else if(((AppointmentUIElement)clickedElem).PointInBodyArea(location))
							{
								if (scrolled )
								{
									appointment = this.appointmentPivot;
				
									if ( appointment == null )
										appointment = this.CalendarInfo.SelectedAppointments[0];
									
									this.InPlaceApptEditManager.StartEdit( appointment, dayViewUIElement.Date, true );								
								}
								else
								{
									appointment = this.appointmentPivot;
				
									if ( appointment == null )
										appointment = this.CalendarInfo.SelectedAppointments[0];

									this.InPlaceApptEditManager.StartEdit(appointment, dayViewUIElement.Date, false );
								}
							}
						}
					}
				}

				// The appointment was clicked, turn the flag off
				//
				this.selectAppointmentReceived = false;
			}

			// Cleared on every mouse up so the next click starts from a no-drag state.
			this.appointmentsWereDragged = false;
		}

		#endregion // ISelectionManager.OnMouseUp

		#region ISelectionManager.GetControl

		System.Windows.Forms.Control Infragistics.Win.UltraWinSchedule.ISelectionManager.GetControl( )
		{
			return this;
		}

		#endregion // ISelectionManager.GetControl

		#region ISelectionManager.GetPivotItem

		Infragistics.Shared.ISelectableItem Infragistics.Win.UltraWinSchedule.ISelectionManager.GetPivotItem( Infragistics.Shared.ISelectableItem item )
		{
			if ( item is SelectableTimeSlot )
				return this.timeSlotPivot;
			else if ( item is VisibleDay )
				return this.visibleDayPivot;
			else if ( item is Appointment )
				return this.appointmentPivot;
			else if (item is Holiday)
				return this.holidayPivot;

			return null;
		}

		#endregion // ISelectionManager.GetPivotItem

		#region ISelectionManager.GetSelectionStrategy

		Infragistics.Win.UltraWinSchedule.ISelectionStrategy Infragistics.Win.UltraWinSchedule.ISelectionManager.GetSelectionStrategy( Infragistics.Shared.ISelectableItem item )
		{
			// if we are in design-mode, do not use any selection behavior on the UltraWinDayView.
			if ( this.DesignMode )
				return null;

			// The exact type is compared, so subclasses of SelectableTimeSlot get no strategy
			// here.
			if ( item.GetType() == typeof( SelectableTimeSlot ) )
			{
				// It's possible to drag an Appointment with a SelectableTimeSlot. Determine the selection strategy based upon .Type
				SelectableTimeSlot timeSlot = item as SelectableTimeSlot;

				if ( timeSlot.Type == SelectableTimeSlotType.TimeSlotSelection )
				{
					// This flag is cleared in OnMouseUp and drives drag-scroll selection.
					this.selectingTimeSlots = true;
					return new SelectionStrategyContiguous( this );
				}
				else if ( timeSlot.Type == SelectableTimeSlotType.AppointmentResizing )
				{
					return new SelectionStrategyContiguous( this );
				}
			}
			else
			{
				if ( item.GetType() == typeof( VisibleDay ) )
					return new SelectionStrategyContiguous( this );
			}

			if ( item is Appointment || item is Holiday )
			{
				switch ( this.CalendarInfo.SelectTypeActivity )
				{
					case SelectType.Extended:
						return new SelectionStrategyExtended(this);
					case SelectType.ExtendedAutoDrag:
						return new SelectionStrategyExtendedAutoDrag( this );
					// For unlisted SelectTypeActivity values the method returns null.
					case SelectType.None:
						return new SelectionStrategyNone( this );
					case SelectType.Single:
						return new SelectionStrategySingle( this );
					case SelectType.SingleAutoDrag:
						return new SelectionStrategySingleAutoDrag( this );
				} 
			}			

			return null;
		}

		#endregion // ISelectionManager.GetSelectionStrategy

		#region ISelectionManager.IsItemSelectableWithCurrentSelection

		bool Infragistics.Win.UltraWinSchedule.ISelectionManager.IsItemSelectableWithCurrentSelection( Infragistics.Shared.ISelectableItem item )
		{
			if ( item is SelectableTimeSlot )
				return true;
			else if ( item is VisibleDay )
				return true;
			else if ( item is Appointment )
				return true;
			else if (item is Holiday)
				return true;

			return false;
		}
		
		#endregion // ISelectionManager.IsItemSelectableWithCurrentSelection

		#region ISelectionManager.IsMaxSelectedItemsExceeded

		bool Infragistics.Win.UltraWinSchedule.ISelectionManager.IsMaxSelectedItemsExceeded( Infragistics.Shared.ISelectableItem item )
		{
			return false;
		}
		
		#endregion // ISelectionManager.IsMaxSelectedItemsExceeded

		#endregion // ISelectionManager Implementation

	} // CLASS END
}
