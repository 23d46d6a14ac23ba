using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinSchedule
{
	#region InPlaceApptEditManager
	/// <summary>
	/// Manages the in place editing of appointments in a UltraDayView
	/// by overlaying a TextBox on the UltraDayView
	/// </summary>
	internal class InPlaceApptEditManager
	{
		//
		// member variables
		//
		DateTime appointmentDate;

		// Our parent DayView that owns this editor
		private UltraDayView dayView = null;

		// the current appointment being edited
		private Appointment appointment = null;

		// used by the customer provider when making its restore caret position call
		// during textbox creation
		//
		bool restoreLastCaretPosition = false;

		/// <summary>
		/// Created lazily by EditorDelayTimer and released in OnDispose.
		/// </summary>
		private Timer editorDelayTimer = null;

		internal InPlaceApptEditManager(UltraDayView dayView)
		{
			this.dayView = dayView;
		}

		/// <summary>
		/// read-only: Tells whether the edit textbox is visible(and hence this appt visible)
		/// </summary>
		internal bool EditInProgress
		{
			get
			{
				return this.dayView.EditorInfoProvider.IsInEditMode;
			}
		}


		/// <summary>
		/// Read only:
		/// Indicates if an edit for an appointment in the DayView is pending.
		/// </summary>
		internal bool EditIsPending
		{
			get
			{
				// An enabled timer means StartEdit has accepted an appointment and is waiting to
				// enter edit mode.
				return this.EditorDelayTimer.Enabled;
			}
		}

		/// <summary>
		/// read-only: the appt being edited
		/// </summary>
		internal Appointment Appointment
		{
			get
			{
				return this.appointment;
			}
		}

		/// <summary>
		/// read-only: the date of the timeslot the appt being edited is displayed upon
		/// </summary>
		internal DateTime AppointmentDate
		{
			get
			{
				return this.appointmentDate;
			}
		}

		/// <summary>
		/// Readonly
		/// </summary>
		private Timer EditorDelayTimer
		{		
			get
			{
				if (this.editorDelayTimer == null)
				{
					// The handler is attached once, when the timer is created, so repeated access
					// never attaches the Tick handler more than once.
					this.editorDelayTimer = Utilities.CreateTimer();

					this.editorDelayTimer.Enabled = false;

					this.editorDelayTimer.Tick += new EventHandler(EditorDelayExpired);
				}

				return editorDelayTimer;
			}
		}

		
		/// <summary>
		/// Begins an inplace edit operation by showing an emedded textbox on
		/// the DayView overlapping the appointment.
		/// </summary>
		/// <param name="appt"></param>
		/// <param name="date"></param>
		/// <param name="restoreLastCaretPosition">Whether or not to restore the caret position in the appointment box</param>
		internal void StartEdit(Appointment appt, DateTime date, bool restoreLastCaretPosition)
		{
			this.StartEdit(appt, date, restoreLastCaretPosition, true);
		}


		/// <summary>
		/// Begins an inplace edit operation by showing an emedded textbox on
		/// the DayView overlapping the appointment.
		/// </summary>
		/// <param name="appt"></param>
		/// <param name="date"></param>
		/// <param name="restoreLastCaretPosition">Whether or not to restore the caret position in the appointment box</param>
		/// <param name="delayEnterEditMode"></param>
		internal void StartEdit(Appointment appt, DateTime date, bool restoreLastCaretPosition, bool delayEnterEditMode)
		{
			// Verify an appointment is being edited
			if (appt == null)
			{
				throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_83"));
			}

			// Asking to edit an appointment that is already being edited does nothing.
			if (dayView.EditorInfoProvider.IsActivityInEditMode(appt))
			{
				return;
			}

			// We need to know what UIElement the appointment resides on
			// 
			UIElement apptElement = this.dayView.GetUIElementFromAppointment(appt, date);

			if (apptElement == null)
			{
				return;
			}

			// Editing needs an embeddable element inside the appointment's element, so there is
			// somewhere to host the editor.
			EmbeddableUIElementBase embeddableElement = apptElement.GetDescendant(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;

			if (embeddableElement == null)
			{
				return;
			}

			// The locked check comes before the event fires, so BeforeAppointmentEdited is never
			// raised for locked appointments.
			if (appt.Locked)
			{
				return;
			}

			// Fire an event so that the user can cancel the edit
			CancelableAppointmentEventArgs cancelArgs = new CancelableAppointmentEventArgs(appt);

			dayView.FireEvent(DayViewEventIds.BeforeAppointmentEdited, cancelArgs);

			if (cancelArgs.Cancel)
			{
				return;
			}

			// Cancels any pending delayed edit, so an earlier request cannot open over this one.
			if (this.EditorDelayTimer.Enabled)
			{
				this.EditorDelayTimer.Enabled = false;
			}

			// we are already editing something
			if (this.EditInProgress)
			{
				// The previous edit is committed rather than discarded before switching
				// appointments.
				this.EndCurrentEdit(true);
			}

			this.appointment = appt;

			// whether or not to restore the caret position when we commit and redisplay the appointment
			this.restoreLastCaretPosition = restoreLastCaretPosition;


			// Save the appointment so DayView can call
			// EndCurrentEditOPeration when the mouse leaves or enters
			// other UIElements
			//
			this.appointmentDate = date;


			if (delayEnterEditMode)
			{
				// The time interval between mouse up and edit, which is fired off of the timer
				//
				EditorDelayTimer.Interval = 400;

				// We must go into edit mode, but only want to create the editor if
				// the mouse stays down for a short period of time. This timer preforms
				// this function.
				//
				this.EditorDelayTimer.Enabled = true;
				
			}
			else
			{
				this.EditorDelayTimer.Enabled = false;
				this.EnterEditMode();
			}
		}

		/// <summary>
		/// Ends the current edit operation, committing its changes if commitChanges flag is set to true.
		/// </summary>
		/// <param name="commitChanges"></param>
		internal void EndCurrentEdit(bool commitChanges)
		{
			this.dayView.EditorInfoProvider.ExitEditMode(commitChanges);
		}

		internal void OnDispose()
		{
			if (this.editorDelayTimer != null)
			{
				this.editorDelayTimer.Enabled = false;
				// Unhooked before Dispose so a late tick cannot call back into this manager. The
				// field is not nulled, so EditorDelayTimer must not be used after this.
				this.editorDelayTimer.Tick -= new EventHandler(EditorDelayExpired);
				this.editorDelayTimer.Dispose();
			}
		}

		/// <summary>
		/// Fires when our delay between mouse up and the inplace editor creation times expires.
		/// </summary>
		/// <param name="source"></param>
		/// <param name="e"></param>
		private void EditorDelayExpired(Object source, EventArgs e)
		{ 
			// Guards against a tick arriving after the timer was turned off.
			if (!this.EditorDelayTimer.Enabled)
			{
				return;
			}

			// One-shot: disabled before entering edit mode so it does not fire again.
			this.EditorDelayTimer.Enabled = false;

			this.EnterEditMode();
		}


		/// <summary>
		/// Creates (or re-displays) the inplace edit Editor for the UltraDayView.
		/// </summary>        
		private void EnterEditMode()
		{
			// Might get here by a mouse up after a double-click. If this is
			// the case, do not enter edit mode.
			if (this.dayView.DoubleClickReceived)
			{
				// Consumes the flag so that only the double-click's own pending edit is
				// suppressed.
				this.dayView.DoubleClickReceived = false;
				return;
			}	

			if (this.dayView.UIElement == null)
			{
				return;
			}

			// Looked up again because the layout may have changed during the delay since
			// StartEdit.
			UIElement apptElement = this.dayView.GetUIElementFromAppointment(appointment, appointmentDate);

			if (apptElement == null)
			{
				return;
			}

			EmbeddableUIElementBase embeddableElement = apptElement.GetDescendant(typeof(EmbeddableUIElementBase)) as EmbeddableUIElementBase;

			if (embeddableElement == null)
			{
				return;
			}

            dayView.EditorInfoProvider.EnterEditModeOnActivity(this.Appointment, embeddableElement);
		}


		/// <summary>
		/// Adjusts the font data so that it will be visible inside the embedded element.
		/// </summary>
		/// <param name="appearance"></param>
		/// <param name="embeddableElement"></param>
		internal void EnsureFontFitsInEditor(ref AppearanceData appearance, EmbeddableUIElementBase embeddableElement)
		{
			if (embeddableElement == null)
			{
				return;
			}

			// Calculate the largest font size needed in order to
			// make the text readable and prevent it from clipping.

			bool foundFit = false;

			// Shrinks one point at a time until "Wy" fits the editor's inner height. It stops at 7
			// points at the smallest, as the loop tests >= 8 before each decrement, even if the
			// text still does not fit.
			while (appearance.FontData.SizeInPoints >= 8 && !foundFit)
			{
				if (this.dayView.MeasureString(appearance, null, "Wy").Height > embeddableElement.RectInsideBorders.Height)
				{
					appearance.FontData.SizeInPoints -= 1;
				}	
				else
				{
					foundFit = true;
				}			
			}
		}

		#region not used
		/// <summary>
		/// Returns a FontStyle enumeration from a FontData object
		/// </summary>
		/// <param name="appearance"></param>
		/// <returns></returns>
		private FontStyle FontStyleFromAppearance(AppearanceData appearance)
		{
			FontStyle fontStyle = FontStyle.Regular;

			if (appearance.FontData.Bold == DefaultableBoolean.True)
			{
				fontStyle |= FontStyle.Bold;
			}

			if (appearance.FontData.Italic == DefaultableBoolean.True)
			{
				fontStyle |= FontStyle.Italic;
			}

			if (appearance.FontData.Underline == DefaultableBoolean.True)
			{
				fontStyle |= FontStyle.Underline;
			}

			if (appearance.FontData.Strikeout == DefaultableBoolean.True)
			{
				fontStyle |= FontStyle.Strikeout;
			}

			return fontStyle;
		}
		#endregion not used
	}
	#endregion InPlaceApptEditManager
}
