using System;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule
{
	#region AppointmentResizeData
	/// <summary>
	/// This class is a helper class that holds appointment resizing state information
	/// </summary>
	internal class AppointmentResizeData
	{

		//
		// member variables
		//

		// Original state of the appointment before resizing
		DateTime originalApptStartTime;

		// Original state of the appointment before resizing
		DateTime originalApptEndTime;

		// Number of time slots spanned at the last resize step
		int lastTotalTimeSlotsSpanned = 0;

		// Easy flag for determining if we are resizing
		bool resizing = false;

		// Whether the appointment is being resized from its bottom edge
		//
		bool resizingFromBottom = true;

		// If the user is resizing the appointment, we must keep track of
		// the primary appointment being worked with
		Appointment appointment = null;

		// Keep track of the overall position of the pivot timeslot, either
		// the earliest or latest timeslot based on resizingFromBottom
		//
		int pivotTimeSlotOverallPosition = 0;


		// 
		// Constructor
		//
		internal AppointmentResizeData()
		{
		
		}

		/// <summary>
		/// Starts an appointment resize operation
		/// </summary>		
		/// <param name="resizingFromBottom"></param>
		/// <param name="appointment"></param>
		/// <param name="pivotTimeSlotOverallPosition"></param>
		internal void StartResize(bool resizingFromBottom, Appointment appointment, int pivotTimeSlotOverallPosition)
		{
			// Start and end times are captured here, before the appointment changes, so the resize
			// can be measured from them or undone.
			this.resizing = true;
			this.resizingFromBottom = resizingFromBottom;
			this.appointment = appointment;
			this.originalApptStartTime = appointment.StartDateTime;
			this.originalApptEndTime  = appointment.EndDateTime;
			// Overall position of the slot the resize pivots on. Depending on resizingFromBottom,
			// this is the earliest or latest slot.
			this.pivotTimeSlotOverallPosition = pivotTimeSlotOverallPosition;
		}

		/// <summary>
		/// Cleans up and reinitializes variables for the resize operation
		/// </summary>
		internal void EndResize()
		{						
			// Only the flag and the appointment are reset. The original times, pivot and
			// LastTotalTimeSlotsSpanned keep their last values until the next StartResize
			// overwrites them.
			this.resizing = false;
			
			this.appointment = null;
		}

		// 
		// ACCESSORS AND PROPERTIES
		//


		/// <summary>
		/// Returns the primary appointment being resized.
		/// </summary>
		internal Appointment Appointment
		{
			get
			{
				return this.appointment;
			}
		}


		/// <summary>
		/// Tracks how many time slots the mouse must drag to ensure a specific resize effect
		/// </summary>
		internal int LastTotalTimeSlotsSpanned
		{
			// Lets each mouse move compare against the previous slot span, so the appointment is
			// changed only when the span differs.
			get
			{
				return this.lastTotalTimeSlotsSpanned;
			}
			set
			{
				this.lastTotalTimeSlotsSpanned = value;
			}
		}


		/// <summary>
		/// Indicates whether or not an appointment resize is in progress
		/// </summary>
		internal bool Resizing
		{
			get
			{
				return this.resizing;
			}
		}

		/// <summary>
		/// Indicates whether the appoitnment is being resized from its top span or bottom span
		/// </summary>
		internal bool ResizingFromBottom
		{
			get
			{
				return this.resizingFromBottom;
			}
		}


		/// <summary>
		/// Read only. Gets the original startdate of the appointment being resized
		/// </summary>
		internal DateTime OriginalAppointmentStartTime
		{
			get
			{
				return this.originalApptStartTime;
			}
		}

		/// <summary>
		/// Reav only. Gets the original enddate of the appointment being resized
		/// </summary>
		internal DateTime OriginalAppointmentEndTime
		{
			get
			{
				return this.originalApptEndTime;
			}
		}

		/// <summary>
		/// Indicates the overall position of the ttimeslot where the resizing operation began.
		/// </summary>
		internal int PivotTimeSlotOverallPosition
		{
			get
			{
				return this.pivotTimeSlotOverallPosition;
			}
		}

	}
	#endregion AppointmentResizeData
}
