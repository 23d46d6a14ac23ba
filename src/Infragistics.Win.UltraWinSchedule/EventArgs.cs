namespace Infragistics.Win.UltraWinSchedule
{
	using System;
	using System.CodeDom;
	using System.ComponentModel;
	using System.ComponentModel.Design;
	using System.Drawing.Design;
	using System.Resources;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;

	/// <summary>
	/// CancelableAppointmentsEventArgs
	/// </summary>
	public class CancelableAppointmentsEventArgs : System.ComponentModel.CancelEventArgs
	{
		private Appointment[] appointments = null;

		/// <summary>
		/// Initializes a new instance of a CancelableAppointmentsEventArgs.
		/// </summary>
		/// <param name="appointments">The appointments involved.</param>
		public CancelableAppointmentsEventArgs(Appointment[] appointments)
		{
			// The array is stored as given, so handlers see the caller's array and a null array
			// stays null.
			this.appointments = appointments;
		}
		/// <summary>
		/// Returns the appointments involved.
		/// </summary>
		public Appointment[] Appointments
		{
			get {return this.appointments;}
		}
	}

	/// <summary>
	/// Contains arguments for the AfterAppointmentsMoved event.
	/// </summary>
	public class AfterAppointmentsMovedEventArgs : System.EventArgs
	{
		private Appointment[] appointments = null;

		/// <summary>
		/// Initializes a new instance of <see cref="AfterAppointmentsMovedEventArgs"/>.
		/// </summary>
		/// <param name="appointments">The moved appointments.</param>
		public AfterAppointmentsMovedEventArgs(Appointment[] appointments)
		{
			this.appointments = appointments;
		}
		/// <summary>
		/// Returns the moved appointments.
		/// </summary>
		public Appointment[] Appointments
		{
			get {return this.appointments;}
		}
	}

	/// <summary>
	/// Contains arguments for the BeforeAppointmentResized event.
	/// </summary>
	public class BeforeAppointmentResizedEventArgs : CancelableAppointmentEventArgs
	{
		private DateTime newStartTime;
		private DateTime newEndTime;

		/// <summary>
		/// Initializes a new instance of <see cref="BeforeAppointmentResizedEventArgs"/>.
		/// </summary>
		/// <param name="appointment">The appointment being resized.</param>
		/// <param name="newStartTime">The new start time.</param>
		/// <param name="newEndTime">The new end time.</param>
		public BeforeAppointmentResizedEventArgs(Appointment appointment, DateTime newStartTime, DateTime newEndTime ) : base( appointment )
		{
			// Both times are stored as passed; nothing checks that start precedes end.
			this.newStartTime = newStartTime;
			this.newEndTime = newEndTime;
		}

		/// <summary>
		/// Returns the new start time of the appointment being resized.
		/// </summary>
		public DateTime NewStartTime
		{
			get {return this.newStartTime;}
		}

		/// <summary>
		/// Returns the new end time of the appointment being resized.
		/// </summary>
		public DateTime NewEndTime
		{
			get {return this.newEndTime;}
		}
	}

	/// <summary>
	/// Contains arguments for the BeforeTimeSlotSelectionChanged event.
	/// </summary>
	public class BeforeTimeSlotSelectionChangedEventArgs : System.ComponentModel.CancelEventArgs
	{
		private SelectedTimeSlotRange oldSelectedTimeSlotRange = null;
		private SelectedTimeSlotRange newSelectedTimeSlotRange = null;

		/// <summary>
		/// Initializes a new instance of <see cref="BeforeTimeSlotSelectionChangedEventArgs"/>.
		/// </summary>
		/// <param name="oldSelectedTimeSlotRange">The old selected timeslot range.</param>
		/// <param name="newSelectedTimeSlotRange">The new selected timeslot range.</param>
		public BeforeTimeSlotSelectionChangedEventArgs( SelectedTimeSlotRange oldSelectedTimeSlotRange, 
														SelectedTimeSlotRange newSelectedTimeSlotRange)
		{
			// Either range may be null, because the defaults are null and nothing checks them.
			this.oldSelectedTimeSlotRange = oldSelectedTimeSlotRange;
			this.newSelectedTimeSlotRange = newSelectedTimeSlotRange;
		}

		/// <summary>
		/// Returns the old selected timeslot range.
		/// </summary>
		public SelectedTimeSlotRange OldSelectedTimeSlotRange
		{
			get {return this.oldSelectedTimeSlotRange;}
		}
		/// <summary>
		/// Returns the new selected timeslot range.
		/// </summary>
		public SelectedTimeSlotRange NewSelectedTimeSlotRange
		{
			get {return this.newSelectedTimeSlotRange;}
		}
	}

	/// <summary>
	/// Contains arguments for the BeforeAppointmentToolTipDisplayed event.
	/// </summary>
	public class BeforeAppointmentToolTipDisplayedEventArgs : CancelableAppointmentEventArgs
	{
		private string toolTipText;

		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		/// <param name="appointment">The appointment the tooltip is displayed for.</param>
		/// <param name="toolTipText">The tooltip text.</param>
		public BeforeAppointmentToolTipDisplayedEventArgs( Appointment appointment, string toolTipText ) : base( appointment )
		{
			this.toolTipText = toolTipText;
		}

		/// <summary>
		/// Specifies the tooltip text to be displayed.
		/// </summary>
		public string ToolTipText
		{
			get { return this.toolTipText;}
			// Handlers may replace the text before the tooltip shows.
			set { this.toolTipText = value;}
		}
	}

	/// <summary>
	/// Contains arguments for the BeforeAppointmentsDeleted event.
	/// </summary>
	public class BeforeAppointmentsDeletedEventArgs : CancelableAppointmentsEventArgs
	{
		private bool displayPromptMsg;

		/// <summary>
		/// Initializes a new instance of <see cref="BeforeAppointmentsDeletedEventArgs"/>.
		/// </summary>
		/// <param name="appointments">The appointments being deleted.</param>
		/// <param name="displayPromptMsg">Whether a prompt should be displayed.</param>
		public BeforeAppointmentsDeletedEventArgs( Appointment[] appointments, bool displayPromptMsg  ) : base( appointments )
		{
			this.displayPromptMsg = displayPromptMsg;
		}

		/// <summary>
		/// Specifies whether a prompt should be displayed before an appointment is deleted.
		/// </summary>
		public bool DisplayPromptMsg
		{
			get {return this.displayPromptMsg;}
			// Handlers may turn the confirmation prompt on or off before deletion.
			set { this.displayPromptMsg = value;}
		}
	}

	/// <summary>
	/// Contains arguments for the BeforeDayViewScroll event.
	/// </summary>
	public class BeforeDayViewScrollEventArgs : System.ComponentModel.CancelEventArgs
	{
		private TimeSlot timeSlot = null;

		/// <summary>
		/// Initializes a new instance of <see cref="BeforeDayViewScrollEventArgs"/>.
		/// </summary>
		/// <param name="timeSlot">The time slot involved in the scroll.</param>
		public BeforeDayViewScrollEventArgs(TimeSlot timeSlot)
		{
			this.timeSlot = timeSlot;
		}
		/// <summary>
		/// Returns the time slot involved in the scroll.
		/// </summary>
		public TimeSlot TimeSlot
		{
			get {return this.timeSlot;}
		}
	}

	/// <summary>
	/// Contains arguments for the AfterDayViewScroll event.
	/// </summary>
	public class AfterDayViewScrollEventArgs : System.EventArgs
	{
		private TimeSlot timeSlot = null;

		/// <summary>
		/// Initializes a new instance of <see cref="AfterDayViewScrollEventArgs"/>.
		/// </summary>
		/// <param name="timeSlot">The time slot involved in the scroll.</param>
		public AfterDayViewScrollEventArgs(TimeSlot timeSlot)
		{
			this.timeSlot = timeSlot;
		}

		/// <summary>
		/// Returns the time slot involved in the scroll.
		/// </summary>
		public TimeSlot TimeSlot
		{
			get {return this.timeSlot;}
		}
	}

	/// <summary>
	/// Contains arguments for the VisibleDayCalculated and AfterVisibleDateRangeCalculated events.
	/// </summary>
	public class VisibleDayEventArgs : System.EventArgs
	{
		private VisibleDay visibleDay = null;
		/// <summary>
		/// Initializes a new instance of <see cref="VisibleDayEventArgs"/>.
		/// </summary>
		/// <param name="visibleDay">The visible day.</param>
		public VisibleDayEventArgs( VisibleDay visibleDay )
		{
			this.visibleDay = visibleDay;
		}

		/// <summary>
		/// Returns the visible day.
		/// </summary>
		public VisibleDay VisibleDay
		{
			get {return this.visibleDay;}
		}
	}
}
