using System;
using System.Collections;
using System.Windows.Forms;
using Infragistics.Win.UltraWinSchedule;
using Infragistics.Win.UltraWinSchedule.DayView;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Used for storing and managing date state
	/// during drag and drop operations.
	/// </summary>
	internal class AppointmentDragData
	{
		/// <summary>
		/// Never assigned in the shown code.
		/// </summary>
		UltraDayView dayView;

		// The appointment where the drag originated(primary)
		internal Appointment PrimaryAppointment;

		// holds the last date the origin of the dragged appt occupied
		internal DateTime LastAllDayEventAreaDragDate;

		// Holds the last Timeslot entered during the appt drag
		internal TimeSlotUIElement LastTimeSlot;

		// Holds any appointments that may have been duplicated and placed in the timeslots
		internal ArrayList DuplicatedAppointments;

		// Holds the appointment info for the Primary appointment, and all
		// sibling appointments of the Primary appointment
		// HoldAppointinfo stores type AppointmentInfo
		internal ArrayList HoldAppointmentInfo;

		/// <summary>
		/// Not initialized by this class, so it starts false on every new instance.
		/// </summary>
		internal bool ReceivedInitialTimeSlotDrag;

		// The original start datetime of the dragged appintment
		internal DateTime OriginStartDateTime;

		// The original end datetime of the dragged appintment
		internal DateTime OriginEndDateTime;

		/// <summary>
		/// Returns the cached appointment
		/// </summary>
		/// <param name="appt"></param>
		/// <returns></returns>
		internal AppointmentInfo GetAppointmentInfo(Appointment appt)
		{

			// Linear search compared with Equals. HoldAppointmentInfo must be assigned before this
			// is called, or the foreach throws.
			foreach(AppointmentInfo info in this.HoldAppointmentInfo)
			{
				if (info.Appt.Equals(appt))
				{
					return info as AppointmentInfo;
				}
			}

			// Null means the appointment is not the primary appointment or one of its tracked
			// siblings.
			return null;
		}
	}
}
