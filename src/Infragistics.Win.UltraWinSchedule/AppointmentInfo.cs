using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinSchedule;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Used internally to store information about an appointment
	/// </summary>
	internal class AppointmentInfo
	{
		// The original appointment stored by the object
		internal Appointment Appt;

		// The original start datetime, which may change
		// as a duplicated appointment is dragged
		internal DateTime OriginalStartDateTime;

		// The original end datetime, which may change
		// as a duplicated appointment is dragged
		internal DateTime OriginalEndDateTime;

		// The original All Day Event property
		internal bool OriginalAllDayEvent;

		// the original DisplayInAllDayEventArea property
		internal bool OriginalDisplayInAllDayEventArea;

		/// <summary>
		/// When a appointment is duplicated because it was dragged, additional
		/// siblings are allocated to increase the number of appointments we can display
		/// concurrently in a time slot. When an appointment is dropped, we must determine
		/// where it was dropped and its origin. This requires that we store the original offset
		/// of each appointment from the primary appointment.
		/// </summary>
		internal TimeSpan OriginalOffsetFromPrimaryAppointment;

		/// <summary>
		/// This property is used to protect against an appointments date getting
		/// adjusted more than once.
		/// </summary>
		internal bool DatesAdjusted;

		/// <summary>
		/// Takes a snapshot of the appointment's original state, so a drop or a cancel can compute
		/// new times or restore the old ones.
		/// </summary>
		internal AppointmentInfo(Appointment appt, DateTime startTime, DateTime endTime, bool allDayEvent, bool displayInAllDayEventArea, TimeSpan originalOffsetFromPrimaryAppointment)
		{
			this.Appt = appt;
			this.OriginalStartDateTime = startTime;
			this.OriginalEndDateTime = endTime;
			this.OriginalAllDayEvent = allDayEvent;
			this.OriginalDisplayInAllDayEventArea = displayInAllDayEventArea;
			this.OriginalOffsetFromPrimaryAppointment = originalOffsetFromPrimaryAppointment;
			// Starts false so the first adjustment is allowed and any later one can be skipped.
			this.DatesAdjusted = false;
		}
	}
}
