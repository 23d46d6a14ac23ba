using System;
using System.Windows.Forms;
using System.Drawing;

namespace Infragistics.Win.UltraWinSchedule
{	
	/// <summary>
	/// This class is used by the TimeSlotDescriptorAreaUIElement Element
	/// and encapsulates it metrics with respect to the DayView. One instance of this class
	/// exists per DayView.
	/// </summary>
	internal partial class TimeSlotDescriptorAreaMetrics
	{
		//
		// static member variables:
		//
	
		/// <summary>
		/// The number of pixels the shortest time slot divider line should protruded
		/// from the center line of the timeslot descriptor area.
		///         i.e.
		///         12:00 AM -|
		///	
		/// </summary>
		static internal readonly int DIVIDER_LINE_EDGE_PADDING = 5;
		

		//
		// member variables
		//
		UltraDayView dayView = null;
		/// <summary>
		/// Both start dirty so the first access computes the values.
		/// </summary>
		bool heightDirty = true;
		bool widthDirty = true;

		// Cached means of caluclating the metrics to improve performance
		//
		Size hourSize;
		Size minuteSize;
		int width = 0;
		int height = 0;
		int shortDividerLineLength = 0;


		// 
		// constructor; only requires reference the DayView which it was constructed for
		//
		internal TimeSlotDescriptorAreaMetrics(UltraDayView dayView)
		{
			this.dayView = dayView;	
		}


		/// <summary>
		/// Controls whether we need the height recalculated
		/// </summary>
		private void VerifyHeight()
		{
			
			if (this.heightDirty)
			{
				// The flag stays dirty until the control is created, so the height is computed on
				// a later access; until then the cached value, initially 0, is returned.
				if (!dayView.Created)
				{
					return;
				}

				this.heightDirty = false;
				
				// The height is just the whole uielements inside client area height, minus
				// the space occupied at the top of the dayview, which is currently being
				// used to display the DayHeadings
				this.height = Math.Max(dayView.UIElement.RectInsideBorders.Height - dayView.HeadingAreaHeight, 0);
			
				
			}
		}


		//
		// PROPERTIES AND ACCESSORS
		//
		


		/// <summary>
		/// Read only. Gets the minimum amount of padding used on
		/// any divider line, which is used when resizing.
		/// </summary>
		internal int DividerLineEdgePadding 
		{
			get
			{
				return DIVIDER_LINE_EDGE_PADDING;
			}
		}

		/// <summary>
		/// Ensures that our height is upt to date, then returns it
		/// </summary>		
		internal int Height
		{
			get
			{				
				this.VerifyHeight();

				return height;
			}
		}


		/// <summary>
		/// Returns whether or not the heght is dirty
		/// </summary>
		internal bool HeightDirty
		{
			get
			{
				return this.heightDirty;
			}
			set
			{
				this.heightDirty = value;
			}
		}


		/// <summary>
		/// Ensures that our hourSize is up to date, then returns it
		/// </summary>
		internal Size HourSize
		{	
			get
			{
				// construct if needed
				this.VerifyWidth();
				// The height is verified too, since the hour and minute sizes may depend on it.
				this.VerifyHeight();

				return this.hourSize;
			}
		}
		
		
		/// <summary>
		/// Ensures that our minuteSize is up to date, then returns it
		/// </summary>
		internal Size MinuteSize
		{
			get
			{
				// construct if needed
				this.VerifyWidth();
				this.VerifyHeight();

				return this.minuteSize;
			}
		}
		

		/// <summary>
		/// Ensures that the shortDividerLineLength is up to date,
		/// then returns it
		/// </summary>
		internal int ShortDividerLineLength
		{
			get
			{
				// construct if needed
				this.VerifyWidth();
				
				return this.shortDividerLineLength;
			}
		}
		

		/// <summary>
		/// Ensures that our width is up to date, then returns it
		/// </summary>
		internal int Width
		{
			get
			{
				this.VerifyWidth();

				return this.width;
			}
		}


		/// <summary>
		/// Ensures that our width is up to date, then returns it
		/// </summary>
		internal int ContainerWidth
		{
			get
			{
				if (!this.dayView.AdditionalTimeZoneVisible)
				{
					return this.Width;
				}

				// With an additional time zone shown, two label columns of equal width sit side by
				// side.
				return (this.Width * 2);
			}
		}

		/// <summary>
		/// Returns whether or not the width is dirty
		/// </summary>
		internal bool WidthDirty
		{
			get
			{
				return this.widthDirty;
			}
			set
			{
				this.widthDirty = value;
			}
		}
		
	}
	
}
