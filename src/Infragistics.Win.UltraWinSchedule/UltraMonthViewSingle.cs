#region Using directives

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Design;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Text;
using System.IO;
using System.Windows.Forms;
using System.Reflection;

using Infragistics.Win;
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;

using Infragistics.Win.UltraWinSchedule.MonthViewSingle;

#endregion // Using directives

namespace Infragistics.Win.UltraWinSchedule
{
	#region UltraMonthViewSingle Attributes

	[UltraLicenseAttribute("UltraMonthViewSingle")]
	#endregion UltraMonthViewSingle Attributes
	/// <summary>
	///		The UltraMonthViewSingle control displays a single calendar month up to six weeks per page.  You can configure any attribute of the component to suit your application's calendar
	///		needs.  The UltraMonthViewSingle handles scrolling, as well as appointment, holiday and note assignment and display.
	/// </summary>
	[LicenseProvider(typeof(Infragistics.Shared.UltraLicenseProvider))]
	[ToolboxBitmap(typeof(UltraMonthViewSingle))]
	[DefaultProperty("Name")]
	[DefaultEvent("Click")]
	[Designer(typeof(UltraControlDesigner))]
	public class UltraMonthViewSingle : UltraMonthViewSingleBase, Infragistics.Shared.IUltraLicensedComponent
	{
		#region Private Members

		private UltraMonthViewSingleUIElement mainElement = null;

		private UIElementBorderStyle borderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
		private UIElementBorderStyle borderStyleWeekNumber = UIElementBorderStyle.Default;

		private const UIElementBorderStyle defaultBorderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
		private const UIElementBorderStyle defaultBorderStyleWeekNumber = UIElementBorderStyle.Default;

		private DayDisplayStyleEnum dayOfWeekHeaderDisplayStyle = DayDisplayStyleEnum.Auto;
		private const DayDisplayStyleEnum defaultDayOfWeekHeaderDisplayStyle = DayDisplayStyleEnum.Auto;

		private System.DateTime firstVisibleDay;
		
		private bool dayOfWeekHeadersVisible = true;
		private const bool defaultDayOfWeekHeadersVisible = true;
		
		private bool weekNumbersVisible = false;

		private MonthViewSingle.KeyActionMappings keyActionMappings = null;

		private bool recalcFirstVisibleDay = true;

		private WeekendDisplayStyleEnum weekendDisplayStyle = WeekendDisplayStyleEnum.Compressed;

		private int visibleWeeks = 5;

		private YearDisplayStyleEnum yearDisplayStyle;

		private System.DateTime scrollDate = new DateTime();
		private int scrollChangeLarge = 5;

		private const int defaultScrollChangeLarge = 5;
		private const int defaultVisibleWeeks = 5;
		private const WeekendDisplayStyleEnum defaultWeekendDisplayStyle = WeekendDisplayStyleEnum.Compressed;
		private const bool defaultWeekNumbersVisible = false;
		private const YearDisplayStyleEnum defaultYearDisplayStyle = YearDisplayStyleEnum.FirstDayOfYear;

		#endregion //Private Members

		#region Constructor

		/// <summary>
		/// Standard constructor. Use this to create a new UltraMonthViewSingle at runtime.
		/// </summary>
		public UltraMonthViewSingle() : base()
		{
			// A missing license file is ignored and leaves license null. Dispose checks for null
			// before releasing it.
			try
			{
				this.license = LicenseManager.Validate(typeof(UltraMonthViewSingle), this) as Infragistics.Shared.UltraLicense;
			}
			catch (FileNotFoundException)
			{
			}

            this.mainElement = new UltraMonthViewSingleUIElement(this);

            // SetBoundsCore of UltraCalendar assumes that ControlUIelement has already been instantiated
            // and calls DirtySizing in ControlUIElement. So make sure to instantiate this before calling
            // SetBoundsCore, otherwise you will generate a null reference exception which really messes up
            // the VS designer for ultra control
            //
			this.SetBoundsCore(0, 0, 300, 225, BoundsSpecified.Size | BoundsSpecified.Location );
		}
		#endregion	// Constructor
		
		#region About

		/// <summary>
		///	Returns the AboutBox Dialog for Infragistics controls.
		/// </summary>
		/// <remarks>
		/// <p class="body">Invoke About to display a dialog containing version information about Infragistics controls.
		/// <p class="body">VS.NET users may invoke the dialog from the <b>(About)</b> property in the Properties Window.
		/// </remarks>
		[LocalizedCategory("LC_Design")]
		[LocalizedDescription("LD_UltraMonthViewSingle_P_About")]
		[Editor(typeof(Infragistics.Shared.AboutDialogEditor), typeof(UITypeEditor))]
		[ParenthesizePropertyName( true )]
		[EditorBrowsable(EditorBrowsableState.Never)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[DesignOnly(true)]
		public object About { get { return null; } }

		#endregion About

		#region License

		UltraLicense IUltraLicensedComponent.License
		{
			get { return this.license; }
		}

		#endregion License

		#region IsInputKey

		/// <summary>
		/// Overridden. Returns true for keys that are mapped to an action in the current state.
		/// </summary>
		/// <param name="keyData">The key to test.</param>
		protected override bool IsInputKey(Keys keyData)
		{
			// Keys are claimed only while focus is inside the control. Otherwise arrows and Tab
			// keep their normal form navigation.
			if (this.ContainsFocus == false)
				return false;

			// A key counts as input only if it is mapped for the current state, so the same key
			// can be an input key in one state and not in another.
			if (KeyActionMappings.IsKeyMapped(keyData, (long)CurrentState))
				return true;
			return base.IsInputKey( keyData );
		}

		#endregion IsInputKey

		#region Dispose

		/// <summary>
		/// Overridden. Releases the unmanaged resources used by the control and optionally releases the managed resources.
		/// </summary>
		/// <param name="disposing">Determines whether the method call comes from a Dispose method (its value is true) or from a finalizer (its value is false).</param>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// Release the license object
                if (this.license != null)
                {
                    ((License)this.license).Dispose();
                    // Clearing the field stops a second Dispose from releasing the license again.
                    this.license = null;
                }
			}
			
			// Pass back to the base class
			base.Dispose( disposing );
		}
		#endregion Dispose

		#region ControlUIElement

		/// <summary>
		/// Gets the Control's Main UIElement (__ControlUIElement)
		/// </summary>
		protected override ControlUIElementBase ControlUIElement { get { return this.mainElement; } }
		#endregion ControlUIElement

		#region CurrentState

		/// <summary>
		/// [READ ONLY] The current state of the UltraMonthViewSingle. This is an internal property.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[Browsable(false)]
		public MonthViewSingle.UltraMonthViewSingleState CurrentState
		{
			get
			{
				// The state is a bit set built from the current selection, pivot, edit mode and
				// position. Key mappings are matched against it, so each flag set here enables or
				// blocks the key actions that require it.
				long currentState = 0;

				if (this.CalendarInfo.ActiveDay != null)
					currentState |= (long)UltraMonthViewSingleState.DayActive;

				if (this.EditorInfoProvider.IsInEditMode)
					currentState |= (long)(UltraMonthViewSingleState.InEditMode);

				// If we have an active item and it's not a day then that
				// has to be either an appointment, or a note, or a holiday.
				if (!(this.pivotItem is Day) && !(this.pivotItem is Week) && this.pivotItem != null)
					currentState |= (long)MonthViewSingle.UltraMonthViewSingleState.HasActiveActivity;

				if ((this.pivotItem is Day) == true)
					currentState |= (long)MonthViewSingle.UltraMonthViewSingleState.HasDayActive;
			
				if (RemoveTime(this.GetFirstVisibleDayAsDateTime()) == RemoveTime(this.CalendarInfo.ActiveDay.Date))
					currentState |= (long)UltraMonthViewSingleState.FirstDayInViewActive;
				
				if (this.GetFirstVisibleDateInWeekFromDate(this.CalendarInfo.ActiveDay.Date).Date == this.CalendarInfo.ActiveDay.Date.Date)
					currentState |= (long)UltraMonthViewSingleState.FirstDayInWeekActive;

				if (RemoveTime(this.GetLastVisibleDayAsDateTime()) == RemoveTime(this.CalendarInfo.ActiveDay.Date))
					currentState |= (long)UltraMonthViewSingleState.LastDayInViewActive;
			
				if (this.pivotItem is Day)
				{
					Day day = this.pivotItem as Day;
					// In the compressed layout Saturday and Sunday share a cell, so they are
					// flagged as the first and the last day of that cell.
					if ( day.DayOfWeek.DayOfTheWeek == DayOfWeekEnum.Saturday &&
						WeekendDisplayStyle == WeekendDisplayStyleEnum.Compressed )
					{
						currentState |= (long)UltraMonthViewSingleState.FirstVisibleWeekendDayActive;
					}
				}
				
				if (this.pivotItem is Day)
				{
					Day day = this.pivotItem as Day;
					if ( day.DayOfWeek.DayOfTheWeek == DayOfWeekEnum.Sunday &&
						WeekendDisplayStyle == WeekendDisplayStyleEnum.Compressed )
					{
						currentState |= (long)UltraMonthViewSingleState.LastVisibleWeekendDayActive;
					}
				}

				if ( this.CalendarInfo.SelectedAppointments.Count > 0 )
					currentState |= (long)UltraMonthViewSingleState.AnyAppointmentsSelected;

				// NoActiveActivity means no appointment, holiday or note is selected. A pivot
				// without a selection still counts as none.
				if ( this.CalendarInfo.SelectedAppointments.Count == 0 && this.CalendarInfo.SelectedHolidays.Count == 0 && this.CalendarInfo.SelectedNotes.Count == 0 )
					currentState |= (long)UltraMonthViewSingleState.NoActiveActivity;
			
				if ( this.AutoAppointmentDialog == true )
					currentState |= (long)UltraMonthViewSingleState.IsAutoAppointmentDialogEnabled;


				// Locked appointments and notes set one shared flag, so editing actions can be
				// mapped away from both.
				if ( this.pivotItem is Appointment && ((Appointment)pivotItem).Locked == true )
					currentState |= (long)UltraMonthViewSingleState.PivotItemIsLocked;

				if ( this.pivotItem is Note && ((Note)pivotItem).Locked == true )
					currentState |= (long)UltraMonthViewSingleState.PivotItemIsLocked;

				if ( this.CalendarInfo.NextDayIsInMinMaxRange == true )
					currentState |= (long)UltraMonthViewSingleState.NextDayIsInMinMaxDateRange;

				if ( this.CalendarInfo.PreviousDayIsInMinMaxRange == true )
					currentState |= (long)UltraMonthViewSingleState.PreviousDayIsInMinMaxDateRange;

				// The edited activity's type is flagged only while the editor is actually open.
				if (this.EditorInfoProvider.IsInEditMode && this.editModeActivity != null)
				{
					if(this.editModeActivity is Appointment)
						currentState |= (long)UltraMonthViewSingleState.IsAppointmentEditActive;
					else if (this.editModeActivity is Note)
						currentState |= (long)UltraMonthViewSingleState.IsNoteEditActive;
				}

				return (UltraMonthViewSingleState) currentState;
			}
		}
		#endregion CurrentState

		#region PerformKeyAction
		/// <summary>
		/// Performs the requested action on the UltraMonthViewSingle.
		/// </summary>
		/// <param name="actionCode">The action to be performed on the calendar control.</param>
		/// <param name="shiftKeyDown">True if the Shift key is currently down; false otherwise.</param>
		/// <param name="ctlKeyDown">True if the Control key is currently down; false otherwise.</param>
		/// <returns>True if the action succeeded; false otherwise</returns>
		protected internal virtual bool PerformKeyAction(Enum actionCode, bool shiftKeyDown, bool ctlKeyDown)
		{
			// The state is computed twice, once here and once in PerformAction. Both checks must
			// pass for the action to run.
			bool result = this.KeyActionMappings.IsActionAllowed(actionCode, (long)CurrentState);

			if (result)
				result = this.PerformAction( (UltraMonthViewSingleAction)actionCode, shiftKeyDown, ctlKeyDown);

			return result;
		}

		/// <summary>
		/// Performs the requested action on the UltraMonthViewSingle.
		/// </summary>
		/// <param name="actionCode">Identifies the action to be performed.</param>
		/// <param name="shift">True if the Shift key is currently down; false otherwise.</param>
		/// <param name="control">True if the Control key is currently down; false otherwise.</param>
		public virtual bool PerformAction(UltraMonthViewSingleAction actionCode, bool shift, bool control)
		{
			ISelectableItem selItem = null;

			// Every action is checked against the key mappings for the current state, so calling
			// PerformAction directly obeys the same rules as keyboard input.
			if (this.KeyActionMappings.IsActionAllowed(actionCode, (long)CurrentState))
			{
				switch (actionCode)
				{
					case UltraMonthViewSingleAction.ScrollDownByLargeChange:
					{
						ScrollControl(this.ScrollChangeLarge, false, ScrollEventType.LargeIncrement, true);
						return true;

					}

					case UltraMonthViewSingleAction.ScrollUpByLargeChange:
					{
						ScrollControl(this.ScrollChangeLarge, true, ScrollEventType.LargeDecrement, true);
						return true;
					}

					case UltraMonthViewSingleAction.NextActivityByTab:
					{
						// The next activity is found before the pivot is unselected, because the
						// search needs the pivot's current element position.
						selItem = this.GetNextVisibleActivity(false);

						if ((this.pivotItem is Appointment) || (this.pivotItem is Note) || (this.pivotItem is Holiday))
						{
							if (this.pivotItem.IsSelected == true)
								this.GetSelectionManager().UnselectItem(this.pivotItem, false);
						}
						
						// When nothing follows the pivot, Tab wraps to the first activity in the
						// view.
						if (selItem == null)
							selItem = GetNextVisibleActivity(this.GetFirstVisibleDayAsDateTime(), false);

						if (selItem != null)
						{
							// The new item becomes both selected and the pivot, so the next Tab
							// continues from it.
							this.GetSelectionManager().SelectItem(selItem, true);
							this.GetSelectionManager().SetPivotItem(selItem, false);

							// Holidays are never edited in place, so edit mode is only closed.
							// Locked notes and appointments are selected instead of edited.
							if (selItem is Holiday)
								this.EditorInfoProvider.ExitEditMode(true);
							else if (selItem is Note && ((Note)selItem).Locked == true )
								((Note)selItem).Selected = true;
							else if (selItem is Appointment && ((Appointment)selItem).Locked == true )
								((Appointment)selItem).Selected = true;
							else
							{
								this.EditActivity(selItem);
							}
						}
						else
							this.EditorInfoProvider.ExitEditMode(true);

						return true;
					}

					case UltraMonthViewSingleAction.PreviousActivityByTab:
					{
						selItem = this.GetNextVisibleActivity(true);

						if ((this.pivotItem is Appointment) || (this.pivotItem is Note) || (this.pivotItem is Holiday))
						{
							if (this.pivotItem.IsSelected == true)
								this.GetSelectionManager().UnselectItem(this.pivotItem, false);
						}

						// Shift+Tab wraps to the last activity in the view, searching backward
						// from the last visible day.
						if (selItem == null)
							selItem = GetNextVisibleActivity(this.GetLastVisibleDayAsDateTime(), true);

						if (selItem != null)
						{
							this.GetSelectionManager().SelectItem(selItem, true);
							this.GetSelectionManager().SetPivotItem(selItem, false);

							if (selItem is Holiday)
								this.EditorInfoProvider.ExitEditMode(true);
							else if (selItem is Note && ((Note)selItem).Locked == true )
								((Note)selItem).Selected = true;
							else if (selItem is Appointment && ((Appointment)selItem).Locked == true )
								((Appointment)selItem).Selected = true;
							else
							{
								this.EditActivity(selItem);
							}
						}
						else
							this.EditorInfoProvider.ExitEditMode(true);

						return true;
					}

					case UltraMonthViewSingleAction.EnterEditMode:
					{
						// Holidays cannot enter edit mode, and without a pivot there is nothing to
						// edit.
						if ((this.pivotItem != null) && !(this.pivotItem is Holiday))
							this.EditActivity(pivotItem);

						return true;
					}

					case UltraMonthViewSingleAction.ExitEditModeAndSaveChanges:
						EditorInfoProvider.ExitEditMode(true);
						return true;

					case UltraMonthViewSingleAction.ExitEditModeAndCancelChanges:
						EditorInfoProvider.ExitEditMode(false);
						return true;

					case UltraMonthViewSingleAction.RemoveSelectedActivities:
					{
						RemoveSelectedActivities();
						return true;
					}

					case UltraMonthViewSingleAction.DisplayAppointmentDialog:
						DisplayAppointmentDialog();
						return true;

					case UltraMonthViewSingleAction.AddNewAppointment:
						AddNewAppointmentForSelectedDays();
						return true;

					default:
						selItem = GetSelectableItem(actionCode, shift, control); 

						if (selItem != null)
						{
							ISelectionStrategy strategy = GetSelectionManager().GetSelectionStrategy(selItem);

							if (strategy != null)
							{
								// Only ToggleDaySelection with Control held resets the selection.
								// Every other navigation keeps or extends it through the selection
								// strategy.
								bool reset = false;
								if (actionCode == UltraMonthViewSingleAction.ToggleDaySelection)
									reset = true;

								if (control == false)
									reset = false;
						
								bool processKeyboard = strategy.ProcessKeyBoardItem(selItem, shift, control, reset);
							
								// The control repaints right away so keyboard navigation is shown
								// before the next message is processed.
								if (processKeyboard)
									this.Update();

								return processKeyboard;
							}
						}
						// Unmapped navigation, or a target day that does not exist, reports
						// failure.
						break;
				}
			}

			return false;
		}
		#endregion PerformKeyAction

		#region BorderStyleDayOfWeekHeader

		/// <summary>
		/// Returns or sets the border style of the day of week headers. Controls the border appearance of all day of the week headers simultaneously, rather than needing to separately change the border style for each day of the week header.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingle_P_BorderStyleDayOfWeekHeader")]
		public UIElementBorderStyle BorderStyleDayOfWeekHeader
		{
			get
			{
				return this.borderStyleDayOfWeekHeader;
			}
			set
			{
				if (false == Enum.IsDefined(typeof(UIElementBorderStyle), value))
					throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_91"));

				if (this.borderStyleDayOfWeekHeader != value) 
				{
					this.borderStyleDayOfWeekHeader = value;
					this.mainElement.DirtyChildElements(true);
				}
			}
		}
 
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeBorderStyleDayOfWeekHeader() { return UIElementBorderStyle.Default != this.borderStyleDayOfWeekHeader; }	
		#endregion BorderStyleDayOfWeekHeader

		#region BorderStyleWeekNumber

		/// <summary>
		/// Returns or sets the border style of the week headers. Controls the border appearance of all week headers simultaneously, rather than needing to separately change the border style for each week header.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingle_P_BorderStyleWeekNumber")]
		public UIElementBorderStyle BorderStyleWeekNumber
		{
			get
			{
				return this.borderStyleWeekNumber;
			}
			set
			{
				if (false == Enum.IsDefined(typeof(UIElementBorderStyle), value))
					throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_92"));

				this.borderStyleWeekNumber = value;
				
				this.mainElement.DirtyChildElements(true);
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeBorderStyleWeekNumber() { return UIElementBorderStyle.Default != this.borderStyleWeekNumber; }
		#endregion BorderStyleWeekNumber

		#region YearDisplayStyle

		/// <summary>
		/// Returns or sets how the year is displayed.
		/// </summary>
		[LocalizedCategory("LC_Appearance")]
		[LocalizedDescription("LD_UltraMonthViewSingle_P_YearDisplayStyle")]
		public YearDisplayStyleEnum YearDisplayStyle
		{
			get
			{
				return this.yearDisplayStyle;
			}
			set
			{
				if (value != this.yearDisplayStyle) 
				{
					if (false == Enum.IsDefined(typeof(YearDisplayStyleEnum), value))
						throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_93"));

					this.yearDisplayStyle = value;
					this.ControlUIElement.DirtyChildElements(true);
				}
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeYearDisplayStyle() { return YearDisplayStyleEnum.FirstDayOfYear != this.yearDisplayStyle; }
		#endregion YearDisplayStyle

		#region DayOfWeekHeaderDisplayStyle

		/// <summary>
		/// Returns or sets the display style of the day of week header. 
		/// </summary>
		/// <remarks>
		/// <p class="body">Controls display of name of the day of the week at the top of the schedule. When DayOfWeekHeadersVisible is True and DayOfWeekHeaderDisplayStyle is set to Auto, then the day of the week is displayed either abbreviated or in full, depending on the amount of space available. When DayOfWeekHeaderDisplayStyle is set to Full, then full day of the week names are always displayed.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_DayOfWeekHeaderDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public DayDisplayStyleEnum DayOfWeekHeaderDisplayStyle
		{
			get
			{
				return this.dayOfWeekHeaderDisplayStyle;
			}
			set
			{
				if (value != this.dayOfWeekHeaderDisplayStyle)
				{
					if (false == Enum.IsDefined(typeof(DayDisplayStyleEnum), value))
						throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_94"));

					this.dayOfWeekHeaderDisplayStyle = value;
					this.ControlUIElement.DirtyChildElements(true);
				}
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDayOfWeekHeaderDisplayStyle() { return DayDisplayStyleEnum.Auto != this.dayOfWeekHeaderDisplayStyle; }
		#endregion DayOfWeekHeaderDisplayStyle

		#region DayOfWeekHeadersVisible

		/// <summary>
		/// Returns or sets a value indicating whether the day of the week header is displayed. 
		/// </summary>
		/// <remarks>
		/// <p class="body">Controls display of name of the day of the week at the top of the schedule. By default, the day of the week is displayed.</p>
		/// <p class="body">DayOfWeekHeadersVisible property works in combination with enumerated property <b>DayOfWeekHeaderDisplayStyle</b>. When DayOfWeekHeadersVisible is True and DayOfWeekHeaderDisplayStyle is set to Auto, then the day of the week is displayed either abbreviated or in full, depending on the amount of space available. When DayOfWeekHeadersVisible is True and DayOfWeekHeaderDisplayStyle is set to Full, then full day of the week names are always displayed. By default, DayOfWeekHeadersVisible is True.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_DayOfWeekHeadersVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool DayOfWeekHeadersVisible
		{
			get
			{
				return this.dayOfWeekHeadersVisible;
			}
			set
			{
				if (this.dayOfWeekHeadersVisible != value)
				{
					this.dayOfWeekHeadersVisible = value;
					// Verifying right away rebuilds the layout now, so the header row's space is
					// added or removed before the next hit test.
					this.ControlUIElement.DirtyChildElements();
					this.ControlUIElement.VerifyChildElements();
				}
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeDayOfWeekHeadersVisible() { bool br_default_value = true; return br_default_value != this.dayOfWeekHeadersVisible; }
		#endregion DayOfWeekHeadersVisible

		#region ScrollChangeLarge

		/// <summary>
		/// Returns or sets the number of weeks by which the UltraMonthViewSingle scrolls forward or backward with each large scroll change.
		/// </summary>
		/// <remarks>
		/// <p class="body">The ScrollChangeLarge is the number of weeks the UltraMonthViewSingle scrolls when the user pages the scrollbar.</p>
		/// <p class="body">When ScrollChangeLarge is set to 20, paging down or up jumps 20 weeks away or back in time.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_ScrollChangeLarge")]
		[LocalizedCategory("LC_Behavior")]
		public override int ScrollChangeLarge
		{
			get
			{
				return this.scrollChangeLarge;
			}
			set
			{
				// Zero or negative page sizes would make large scrolls do nothing or scroll in
				// reverse, so they are rejected.
				if ( value < 1 )
					throw new System.ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_109") );

				this.scrollChangeLarge = value;


				// The scrollbar's page size follows the property right away, because
				// InitializeScrollbar copies it only once.
				this.scrollBar.LargeChange = this.scrollChangeLarge;
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeScrollChangeLarge() { return 5 != this.scrollChangeLarge; }
		#endregion ScrollChangeLarge

		#region WeekendDisplayStyle

		/// <summary>
		/// Returns or sets the weekend style.
		/// </summary>
		/// <remarks>
		/// <p class="body">When 'Compressed', Saturday and Sunday share a single day column.</p>
		/// <p class="body">When 'Full' the weekend days are treated the same way as other days.</p>
		/// <p class="body">The default is 'Compressed'.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_WeekendDisplayStyle")]
		[LocalizedCategory("LC_Appearance")]
		public WeekendDisplayStyleEnum WeekendDisplayStyle
		{
			get
			{
				return this.weekendDisplayStyle;
			}
			set
			{				
				if (this.weekendDisplayStyle == value)
					return;

				if (false == Enum.IsDefined(typeof(WeekendDisplayStyleEnum), value))
					throw new ArgumentOutOfRangeException(SR.GetString("LE_ArgumentOutOfRangeException_95"));

				this.weekendDisplayStyle = value;
				
				// Make sure to recalc the 'first' visible day.
				this.recalcFirstVisibleDay = true;

				this.ControlUIElement.DirtyChildElements(true);
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeWeekendDisplayStyle() { return WeekendDisplayStyleEnum.Compressed != this.weekendDisplayStyle; }
		#endregion WeekendDisplayStyle

		#region VisibleWeeks

		/// <summary>
		/// Returns or sets the number of weeks displayed per page.
		/// </summary>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_VisibleWeeks")]
		[LocalizedCategory("LC_Appearance")]
		public int VisibleWeeks
		{
			get
			{
				return this.visibleWeeks;
			}
			set
			{
                if (this.VisibleWeeks == value)
                    return;

				// At least one week must be shown. ScrollDayIntoView subtracts VisibleWeeks - 1
				// weeks when it scrolls forward.
				if ( value < 1 )
					throw new System.ArgumentOutOfRangeException( SR.GetString("LE_ArgumentOutOfRangeException_96") );

				this.visibleWeeks = value;

				this.ControlUIElement.DirtyChildElements(true);
			}
		}
		/// <summary>
		/// Returns true if the property differs from its default value and needs to be serialized.
		/// </summary>
		protected bool ShouldSerializeVisibleWeeks() { return 5 != this.visibleWeeks; }
		#endregion VisibleWeeks

		#region WeekNumbersVisible

		/// <summary>
		/// Returns or sets a value indicating whether week numbers are displayed.
		/// </summary>
		/// <remarks>
		/// <p class="body">Week numbers are displayed to the left of each week. By default, week numbers are not displayed.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_WeekNumbersVisible")]
		[LocalizedCategory("LC_Appearance")]
		public bool WeekNumbersVisible
		{
			get
			{
				return this.weekNumbersVisible;
			}
			set
			{
				if ( this.weekNumbersVisible != value )
				{
					this.weekNumbersVisible = value;
				
					this.ControlUIElement.DirtyChildElements(true);
				}
			}
		}
		#endregion WeekNumbersVisible
		
		#region FirstVisibleDay

		/// <summary>
		/// [READ ONLY] Returns the Day object which is the first visible day in the calendar.
		/// </summary>
		/// <seealso cref="GetFirstVisibleDayAsDateTime"/>
		[Browsable(false)]
		public override Infragistics.Win.UltraWinSchedule.Day FirstVisibleDay
		{
			get
			{
				DateTime date = GetFirstVisibleDayAsDateTime();

				if (this.CalendarInfo != null)
					return CalendarInfo.GetDay(date, true);
				else
					return null;
			}

		}
		#endregion FirstVisibleDay

		#region KeyActionMappings

		/// <summary>
		/// A collection of KeyActionMapping objects that determine what actions are performed by keyboard input (key press events)
		/// </summary>
		/// <remarks>
		/// <seealso cref="Infragistics.Win.UltraWinSchedule.MonthViewSingle.KeyActionMappings"/>
		/// <seealso cref="MonthViewSingle.KeyActionMapping"/>
		/// </remarks>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public MonthViewSingle.KeyActionMappings KeyActionMappings
		{
			get
			{
				if (this.keyActionMappings == null)
					this.keyActionMappings = new MonthViewSingle.KeyActionMappings();
	
				return this.keyActionMappings;
			}
		}
		#endregion KeyActionMappings

		#region UIElement

		/// <summary>
		/// Member of UI element model, returns actual instance of the element.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[LocalizedDescription("LD_UltraMonthViewSingle_P_UIElement")]
		[Browsable(false)]
		[LocalizedCategory("LC_Data")]
		public UltraMonthViewSingleUIElement UIElement { get { return (UltraMonthViewSingleUIElement)ControlUIElement; } }
		#endregion UIElement

		#region DisplayRectangle

		/// <summary>
		/// Returns the rectangle that represents the display area for the calendar.
		/// </summary>
		/// <remarks>
		///		<p class="body">The rectangle covers the day area together with the day of week headers and the week numbers, when these are visible.</p>
		/// </remarks>
		[LocalizedDescription("LD_UltraMonthViewSingle_P_DisplayRectangle")]
		[LocalizedCategory("LC_Data")]
		public override System.Drawing.Rectangle DisplayRectangle
		{
			get 
			{
				// Without a laid-out month area there is no display area, so an empty rectangle is
				// returned.
				MonthViewSingle.MonthAreaUIElement monthUI =
					this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.MonthAreaUIElement)) as MonthViewSingle.MonthAreaUIElement;
				if (monthUI == null)
					return new Rectangle(0,0,0,0);

				int left = monthUI.Rect.Left;
				int top = monthUI.Rect.Top;
				int width = monthUI.Rect.Width;
				int height = monthUI.Rect.Height;
				
				// The day-of-week header row sits above the days. The rectangle is therefore
				// raised to its top and heightened by its height.
				if (this.DayOfWeekHeadersVisible == true)
				{
					Rectangle rectDOWUI = this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.DayOfWeekHeaderAreaUIElement)).Rect;
					top = rectDOWUI.Top;
					height += rectDOWUI.Height;
				}

				// Week number area is not overlapping the Day Area.  It's to the left of the day area.
				// 
				MonthViewSingle.PreWeekAreaUIElement preweekUI =
					this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.PreWeekAreaUIElement)) as MonthViewSingle.PreWeekAreaUIElement;
				// Week numbers widen the rectangle to the left only while they are shown, even if
				// the element still exists.
				if (preweekUI != null && this.WeekNumbersVisible == true)
				{
					Rectangle rectPreWeekUI = preweekUI.Rect;

					left = rectPreWeekUI.Left;
					width += rectPreWeekUI.Width;
				}

				return new Rectangle(left, top, width, height);
			}
		}
		#endregion DisplayRectangle

		#region GetDayFromPoint

		/// <summary>
		/// Returns the day located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="point">A point in the control's coordinate system.</param>
		/// <seealso cref="GetDayFromPoint(int, int)"/>
		public Day GetDayFromPoint(System.Drawing.Point point)
		{
			return GetDayFromPoint( point.X, point.Y );
		}

		/// <summary>
		/// Returns the day located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="x">Horizontal position in pixels relative to upper-left corner of control.</param>
		/// <param name="y">Vertical position in pixels relative to upper-left corner of control.</param>
		/// <seealso cref="GetDayFromPoint(System.Drawing.Point)"/>
		public override Day GetDayFromPoint(int x, int y)
		{
			MonthViewSingle.DayUIElement dayElement = this.GetDayUIElementFromPoint(x, y);

			if (dayElement != null)
				return dayElement.Day;

			return null;
		}
		#endregion GetDayFromPoint

		#region GetWeekFromPoint

		/// <summary>
		/// Returns the week located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="point">A point in the control's coordinate system.</param>
		/// <seealso cref="GetWeekFromPoint(int, int)"/>
		public Week GetWeekFromPoint(System.Drawing.Point point)
		{
			return GetWeekFromPoint( point.X, point.Y );
		}

		/// <summary>
		/// Returns the week located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="x">Horizontal position in pixels relative to upper-left corner of control.</param>
		/// <param name="y">Vertical position in pixels relative to upper-left corner of control.</param>
		/// <seealso cref="GetWeekFromPoint(System.Drawing.Point)"/>
		public override Week GetWeekFromPoint(int x, int y)
		{
			MonthViewSingle.DayUIElement dayElement = this.GetDayUIElementFromPoint(x, y);

			// A point over a day gives that day's week. A point over a week number gives the week
			// of its first visible day.
			if (dayElement != null)
				return this.CalendarInfo.GetWeek(dayElement.Date);


			MonthViewSingle.WeekNumberUIElement weekNumberElement = this.GetWeekNumberUIElementFromPoint(x, y);
			
			if (weekNumberElement != null)
				return this.CalendarInfo.GetWeek(weekNumberElement.FirstVisibleDayInWeek);

				// Points over neither a day nor a week number give null.
				return null;
		}
		#endregion GetWeekFromPoint

		#region GetAppointmentFromPoint
		/// <summary>
		/// Returns the appointment located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="point">A point in the control's coordinate system.</param>
		/// <seealso cref="GetAppointmentFromPoint(int, int)"/>
		public Appointment GetAppointmentFromPoint(System.Drawing.Point point)
		{
			return this.GetAppointmentFromPoint(point.X, point.Y);
		}
		
		/// <summary>
		/// Returns the appointment located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="x">Horizontal position in pixels relative to upper-left corner of control.</param>
		/// <param name="y">Vertical position in pixels relative to upper-left corner of control.</param>
		/// <seealso cref="GetAppointmentFromPoint(System.Drawing.Point)"/>
		public override Appointment GetAppointmentFromPoint(int x, int y)
		{
			UIElement uiElement = this.GetAppointmentUIElementFromPoint(x, y);

			if (uiElement != null)
			{
				if (uiElement is MonthViewSingle.SingleDayAppointmentUIElement)
				{
					MonthViewSingle.SingleDayAppointmentUIElement singleDayAppointmentUIElement = (MonthViewSingle.SingleDayAppointmentUIElement)uiElement;
					return singleDayAppointmentUIElement.Appointment;
				}
				else if (uiElement is MonthViewSingle.MultiDayAppointmentUIElement)
				{
					MonthViewSingle.MultiDayAppointmentUIElement multiDayAppointmentUIElement = (MonthViewSingle.MultiDayAppointmentUIElement)uiElement;
					return multiDayAppointmentUIElement.Appointment;
				}
			}
			return null;
		}
		#endregion GetAppointmentFromPoint

		#region GetHolidayFromPoint
		/// <summary>
		/// Returns the holiday located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="point">A point in the control's coordinate system.</param>
		/// <seealso cref="GetHolidayFromPoint(int, int)"/>
		public Holiday GetHolidayFromPoint(System.Drawing.Point point)
		{
			return this.GetHolidayFromPoint(point.X, point.Y);
		}
		
		/// <summary>
		/// Returns the holiday located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="x">Horizontal position in pixels relative to upper-left corner of control.</param>
		/// <param name="y">Vertical position in pixels relative to upper-left corner of control.</param>
		/// <seealso cref="GetHolidayFromPoint(System.Drawing.Point)"/>
		public override Holiday GetHolidayFromPoint(int x, int y)
		{
			UIElement uiElement = this.GetHolidayUIElementFromPoint(x, y);

			if (uiElement != null)
			{
				if (uiElement is MonthViewSingle.SingleDayHolidayUIElement)
				{
					MonthViewSingle.SingleDayHolidayUIElement singleDayHolidayUIElement = (MonthViewSingle.SingleDayHolidayUIElement)uiElement;
					return singleDayHolidayUIElement.Holiday;
				}
				else if (uiElement is MonthViewSingle.MultiDayHolidayUIElement)
				{
					MonthViewSingle.MultiDayHolidayUIElement multiDayHolidayUIElement = (MonthViewSingle.MultiDayHolidayUIElement)uiElement;
					return multiDayHolidayUIElement.Holiday;
				}
			}
			return null;
		}
		#endregion GetHolidayFromPoint

		#region GetNoteFromPoint
		/// <summary>
		/// Returns the note located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="point">A point in the control's coordinate system.</param>
		/// <seealso cref="GetNoteFromPoint(int, int)"/>
		public Note GetNoteFromPoint(System.Drawing.Point point)
		{
			return this.GetNoteFromPoint(point.X, point.Y);
		}

		/// <summary>
		/// Returns the note located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="x">Horizontal position in pixels relative to upper-left corner of control.</param>
		/// <param name="y">Vertical position in pixels relative to upper-left corner of control.</param>
		/// <seealso cref="GetNoteFromPoint(System.Drawing.Point)"/>
		public override Note GetNoteFromPoint(int x, int y)
		{
			UIElement uiElement = this.GetNoteUIElementFromPoint(x, y);

			if (uiElement != null)
			{
				if (uiElement is MonthViewSingle.NoteUIElement)
				{
					MonthViewSingle.NoteUIElement noteUIElement = (MonthViewSingle.NoteUIElement)uiElement;
					return noteUIElement.Note;
				}
			}
			return null;
		}
		#endregion GetNoteFromPoint

		#region ScrollDayIntoView
		/// <summary>
		/// Scrolls the specified date into calendar view.
		/// </summary>
		/// <param name="date">Date.</param>
		public void ScrollDayIntoView(DateTime date)
		{
			this.ScrollDayIntoView(date, false);
		}

		/// <summary>
		/// Scrolls the specified date into calendar view.
		/// </summary>
		/// <param name="date">Date.</param>
		/// <param name="firstVisibleWeek">When set to True, always display the date in the first visible week.</param>
		public void ScrollDayIntoView(DateTime date, bool firstVisibleWeek)
		{
			// If the date is already on screen, nothing moves unless the caller asked for it to
			// sit in the first visible week.
			MonthViewSingle.DayUIElement dayElement = this.FindDayUIElement(date);
			
			if (dayElement != null && !firstVisibleWeek)
				return;
			
			// Dates outside the calendar's MinDate/MaxDate are ignored rather than clamped.
			if (date < this.CalendarInfo.MinDate || date > this.CalendarInfo.MaxDate)
				return;

			// The target week is found the same way as in GetFirstVisibleDateInWeekFromDate. A
			// compressed weekend cannot start a row, so the week then starts on the first visible
			// day after Sunday.
			DayOfWeek dow = this.CalendarInfo.DaysOfWeek.GetFirstVisibleDay();

			if (dow.DayOfTheWeek == DayOfWeekEnum.Saturday || dow.DayOfTheWeek == DayOfWeekEnum.Sunday)
			{
				if (this.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed)
					dow = this.CalendarInfo.DaysOfWeek.GetNextVisibleDay(DayOfWeekEnum.Sunday);
			}

			DateTime newFirstVisibleDay = date;
			TimeSpan diff = new TimeSpan(1,0,0,0,0);

			// At most seven steps back are needed to reach the week's starting weekday.
			for (int index = 0; index < 7; index++ )
			{
				if (newFirstVisibleDay.DayOfWeek == (System.DayOfWeek)(int)dow.DayOfTheWeek)
					break;
				
				newFirstVisibleDay = newFirstVisibleDay.Subtract(diff);
			}

			if (newFirstVisibleDay > firstVisibleDay) 
			{ 
				TimeSpan timeSpan = newFirstVisibleDay.Subtract(firstVisibleDay); 
				int weeks = timeSpan.Days / 7; 

				// Moving forward, the scroll stops VisibleWeeks - 1 weeks short so the date lands
				// on the bottom row. For example, a date 10 weeks ahead with 5 visible weeks
				// scrolls 6 weeks and shows the date in the fifth row.
				if (!firstVisibleWeek) 
					weeks = weeks - (this.VisibleWeeks - 1);

				// Backward scrolls place the date in the top row, because the new first visible
				// day is the date's own week.
				this.ScrollControl(weeks, false, ScrollEventType.ThumbPosition, true); 
			} 
			else if (newFirstVisibleDay < firstVisibleDay) 
			{ 
				TimeSpan timeSpan = firstVisibleDay.Subtract(newFirstVisibleDay);
				this.ScrollControl(timeSpan.Days / 7, true, ScrollEventType.ThumbPosition, true); 
			}
				
			// Get the month UI element and call DirtyChildElements on it.
			//
			MonthViewSingle.MonthAreaUIElement monthElement = (MonthViewSingle.MonthAreaUIElement)
				this.ControlUIElement.GetDescendant( typeof( MonthViewSingle.MonthAreaUIElement ) );
			// The month area is dirtied even when no scroll happened, so a call with
			// firstVisibleWeek true still re-lays out the rows.
			if ( null != monthElement )
				monthElement.DirtyChildElements( true );
		}
		#endregion ScrollDayIntoView
		
		#region GetDayOfWeekFromPoint
		/// <summary>
		/// Returns the day of week located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="point">A point in the control's coordinate system.</param>
		/// <seealso cref="GetDayOfWeekFromPoint(int, int)"/>
		public DayOfWeek GetDayOfWeekFromPoint(System.Drawing.Point point)
		{
			return this.GetDayOfWeekFromPoint(point.X, point.Y);
		}

		/// <summary>
		/// Returns the day of week located over the specified x/y coordinate in the UltraMonthViewSingle control.
		/// </summary>
		/// <param name="x">Horizontal position in pixels relative to upper-left corner of control.</param>
		/// <param name="y">Vertical position in pixels relative to upper-left corner of control.</param>
		/// <seealso cref="GetDayOfWeekFromPoint(System.Drawing.Point)"/>
		public override DayOfWeek GetDayOfWeekFromPoint(int x, int y)
		{
			MonthViewSingle.DayUIElement dayElement = this.GetDayUIElementFromPoint(x, y);

			if (dayElement != null)
			{
				// DayOfWeekEnum is cast directly from System.DayOfWeek, so both enums must number
				// Sunday through Saturday the same way. The same holds for the casts in
				// GetFirstVisibleDateInWeekFromDate and ScrollDayIntoView.
				DayOfWeekEnum dayOfWeek = (DayOfWeekEnum)dayElement.Date.DayOfWeek;
				return this.CalendarInfo.DaysOfWeek[ dayOfWeek ];
			}

			MonthViewSingle.DayOfWeekHeaderUIElement dayOfWeekHeaderElement = this.GetDayOfWeekHeaderUIElementFromPoint(x, y);
			
			if (dayOfWeekHeaderElement != null)
				return dayOfWeekHeaderElement.DayOfWeek;

			return null;
		}
		#endregion GetDayOfWeekFromPoint

		#region DayOfWeekHeaderClicked

		/// <summary>
		/// This event is invoked when mouse is clicked over a day header
		/// </summary>
		/// <seealso cref="DayOfWeekHeaderClickedEventArgs"/>
		[LocalizedDescription("LD_UltraMonthViewSingle_E_DayOfWeekHeaderClicked")]
		public event DayOfWeekHeaderClickedEventHandler DayOfWeekHeaderClicked ;

		/// <summary>
		/// This method invokes the DayOfWeekHeaderClicked event
		/// </summary>
		/// <param name="e">Describes the data associated with this event</param>
		protected internal virtual void OnDayOfWeekHeaderClicked(DayOfWeekHeaderClickedEventArgs e)
		{
			// check if anyone has subscribed
			if ( this.DayOfWeekHeaderClicked == null )
				return;

			// check whether the event can be fired
			if ( !EventManager.CanFireEvent(UltraMonthViewSingleEventIds.DayOfWeekHeaderClicked ))
				return;
		
			// increment the in-progress count
			EventManager.IncrementInProgress(UltraMonthViewSingleEventIds.DayOfWeekHeaderClicked );

			try
			{	
				// invoke the delegate
				this.DayOfWeekHeaderClicked( this, e );
			}
			finally
			{
				// decrement the in-progress count
				EventManager.DecrementInProgress( UltraMonthViewSingleEventIds.DayOfWeekHeaderClicked );
			}
		}
		#endregion DayOfWeekHeaderClicked

		#region Base Overrides

		#region GetAppointmentUIElementFromPoint
		/// <summary>
		/// Returns the appointment element located at passed in position or null
		/// </summary>
		/// <param name="x">x-coordinate</param>
		/// <param name="y">y-coordinate</param>
		/// <returns>appointment element located at passed in position. Null if no appointment is located</returns>
		private UIElement GetAppointmentUIElementFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);
			UIElement elem = this.ControlUIElement.ElementFromPoint(pt);
			if (elem == null)
				return null;

			if (elem is MonthViewSingle.SingleDayAppointmentUIElement || elem is MonthViewSingle.MultiDayAppointmentUIElement)
				return elem;

			// The hit element may be a child such as text or an image, so the search climbs
			// through the parents to find the appointment element.
			for (UIElement parent = elem.Parent; parent != null; parent = parent.Parent)
			{
				if (parent is MonthViewSingle.SingleDayAppointmentUIElement || parent is MonthViewSingle.MultiDayAppointmentUIElement)
					return parent;
			}

			return null;
		}
		#endregion GetAppointmentUIElementFromPoint

		#region GetHolidayUIElementFromPoint
		/// <summary>
		/// Returns the holiday element located at passed in position or null
		/// </summary>
		/// <param name="x">x-coordinate</param>
		/// <param name="y">y-coordinate</param>
		/// <returns>holiday element located at passed in position. Null if no holiday is located</returns>
		private UIElement GetHolidayUIElementFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);
			UIElement uiElement = this.ControlUIElement.ElementFromPoint(pt);
			if (uiElement == null)
				return null;

			if (uiElement is MonthViewSingle.SingleDayHolidayUIElement || uiElement is MonthViewSingle.MultiDayHolidayUIElement)
				return uiElement;

			for (UIElement parent = uiElement.Parent; parent != null; parent = parent.Parent)
			{
				if (parent is MonthViewSingle.SingleDayHolidayUIElement || parent is MonthViewSingle.MultiDayHolidayUIElement)
					return parent;
			}

			return null;
		}
		#endregion GetHolidayUIElementFromPoint

		#region GetNoteUIElementFromPoint
		/// <summary>
		/// Returns the note element located at passed in position or null
		/// </summary>
		/// <param name="x">x-coordinate</param>
		/// <param name="y">y-coordinate</param>
		/// <returns>note element located at passed in position. Null if no note is located</returns>
		private UIElement GetNoteUIElementFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);
			UIElement uiElement = this.ControlUIElement.ElementFromPoint(pt);
			if (uiElement == null)
				return null;

			if (uiElement is MonthViewSingle.NoteUIElement)
				return uiElement;

			for (UIElement parent = uiElement.Parent; parent != null; parent = parent.Parent)
			{
				if (parent is MonthViewSingle.NoteUIElement)
					return parent;
			}

			return null;
		}
		#endregion GetNoteUIElementFromPoint

		#region InitializeScrollbar
		/// <summary>
		/// Sets initial scrollbar values.
		/// </summary>
		protected override void InitializeScrollbar()
		{
			this.scrollBar.SmallChange = this.ScrollChangeSmall;
			this.scrollBar.LargeChange = this.ScrollChangeLarge;
			// 109 steps with the middle at 54 give room for roughly a year of weeks on either side
			// of firstScrollDate before the thumb pins.
			this.scrollBar.Maximum = 109;
			this.scrollBar.Minimum = 0;
			// The thumb starts in the middle, which is the position that maps to firstScrollDate.
			this.scrollBar.Value = (this.scrollBar.Maximum - this.scrollBar.Minimum) / 2;
			this.lastScrollValue = this.scrollBar.Value;

			// A year, month and day of 1 means scrollDate still holds the default DateTime. The
			// scroll origin is therefore captured only on the first initialisation.
			if ( this.scrollDate.Year == 1 && this.scrollDate.Month == 1 && this.scrollDate.Day == 1 )
			{
				this.firstScrollDate = this.GetFirstVisibleDayAsDateTime();
				this.scrollDate = this.firstScrollDate;
			}
		}
		#endregion InitializeScrollbar

		#region GetLastVisibleDayAsDateTime
		/// <summary>
		/// Returns the last visible day as a DateTime object
		/// </summary>
		/// <returns>DateTime representing the last visible day</returns>
		private DateTime GetLastVisibleDayAsDateTime()
		{
			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = null;
			foreach (UIElement uiElem in this.ControlUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.MonthAreaUIElement)
					monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)uiElem;
			}

			if (monthAreaUIElement == null)
				return this.GetFirstVisibleDayAsDateTime();

			// The month area is walked from the last week and the last day backward, so the first
			// day element found is the last day shown.
			for (int i = monthAreaUIElement.ChildElements.Count - 1; i >= 0; i--)
			{
				if (monthAreaUIElement.ChildElements[i] is MonthViewSingle.WeekUIElement)
				{
					MonthViewSingle.WeekUIElement weekUIElement = (MonthViewSingle.WeekUIElement)monthAreaUIElement.ChildElements[i];
					for (int j = weekUIElement.ChildElements.Count - 1; j >= 0; j--)
					{
						if (weekUIElement.ChildElements[j] is MonthViewSingle.DayUIElement)
						{
							return ((MonthViewSingle.DayUIElement)weekUIElement.ChildElements[j]).Date;
						}
					}
				}
			}
			// Without any day elements, for example before layout, the last visible day is taken
			// to be the first one.
			return this.GetFirstVisibleDayAsDateTime();
		}
		#endregion GetLastVisibleDayAsDateTime

		#region GetUIElementFromAppointment
		/// <summary>
		/// Returns the appropriate UIElement depending upon the type of appointment (MultiDayAppointmentUIElement or SingleDayAppointmentUIElement)
		/// </summary>
		/// <param name="appointment">The Appointment object for which we would like to find the UIElement object</param>
		/// <returns>UIElement associated with the given appointment or null if no UIElement is found</returns>
		protected override UIElement GetUIElementFromAppointment(Appointment appointment)
		{
			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = null;
			foreach (UIElement uiElem in this.ControlUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.MonthAreaUIElement)
					monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)uiElem;
			}
			
			if (monthAreaUIElement == null)
				return null;

			foreach (UIElement uiElem in monthAreaUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.WeekUIElement)
				{
					MonthViewSingle.WeekUIElement weekUIElement = (MonthViewSingle.WeekUIElement)uiElem;
				
					foreach (UIElement weekUIElem in weekUIElement.ChildElements)
					{
						// Multi-day appointments are children of the week, while single-day ones
						// are children of a day. Both levels are searched.
						if (weekUIElem is MonthViewSingle.MultiDayAppointmentUIElement)
						{
							MonthViewSingle.MultiDayAppointmentUIElement multiDayAppointmentUIElement = (MonthViewSingle.MultiDayAppointmentUIElement)weekUIElem;
							if (multiDayAppointmentUIElement.Appointment == appointment)
								return weekUIElem;
						}
				
						if (weekUIElem is MonthViewSingle.DayUIElement)
						{
							MonthViewSingle.DayUIElement dayUIElement = (MonthViewSingle.DayUIElement)weekUIElem;
				
							foreach (UIElement dayUIElem in dayUIElement.ChildElements)
							{
								if (dayUIElem is MonthViewSingle.SingleDayAppointmentUIElement)
								{
									MonthViewSingle.SingleDayAppointmentUIElement singleDayAppointmentUIElement = (MonthViewSingle.SingleDayAppointmentUIElement)dayUIElem;
									if (singleDayAppointmentUIElement.Appointment == appointment)
										return dayUIElem;
								}
							}
						}
					}
				}
			}
			return null;
		}
		#endregion GetUIElementFromAppointment

		#region GetUIElementFromHoliday
		/// <summary>
		/// Returns the appropriate UIElement depending upon the type of holiday (MultiDayHolidayUIElement or SingleDayHolidayUIElement)
		/// </summary>
		/// <param name="holiday">The Holiday object for which we would like to find the UIElement object</param>
		/// <returns>UIElement associated with the given holiday or null if no UIElement is found</returns>
		protected override UIElement GetUIElementFromHoliday(Holiday holiday)
		{
			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = null;

			foreach (UIElement uiElem in this.ControlUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.MonthAreaUIElement)
					monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)uiElem;
			}
			
			if (monthAreaUIElement == null)
				return null;

			foreach (UIElement uiElem in monthAreaUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.WeekUIElement)
				{
					MonthViewSingle.WeekUIElement weekUIElement = (MonthViewSingle.WeekUIElement)uiElem;
				
					foreach (UIElement weekUIElem in weekUIElement.ChildElements)
					{
						if (weekUIElem is MonthViewSingle.MultiDayHolidayUIElement)
						{
							MonthViewSingle.MultiDayHolidayUIElement multiDayHolidayUIElement = (MonthViewSingle.MultiDayHolidayUIElement)weekUIElem;
							if (multiDayHolidayUIElement.Holiday == holiday)
								return weekUIElem;
						}
				
						if (weekUIElem is MonthViewSingle.DayUIElement)
						{
							MonthViewSingle.DayUIElement dayUIElement = (MonthViewSingle.DayUIElement)weekUIElem;
				
							foreach (UIElement dayUIElem in dayUIElement.ChildElements)
							{
								if (dayUIElem is MonthViewSingle.SingleDayHolidayUIElement)
								{
									MonthViewSingle.SingleDayHolidayUIElement singleDayHolidayUIElement = (MonthViewSingle.SingleDayHolidayUIElement)dayUIElem;
									if (singleDayHolidayUIElement.Holiday == holiday)
										return dayUIElem;
								}
							}
						}
					}
				}
			}
			return null;
		}
		#endregion GetUIElementFromHoliday

		#region GetUIElementFromNote
		/// <summary>
		/// Returns the appropriate UIElement depending upon the type of note (NoteUIElement)
		/// </summary>
		/// <param name="note">The Note object for which we would like to find the UIElement object</param>
		/// <returns>UIElement associated with the given note or null if no UIElement is found</returns>
		protected override UIElement GetUIElementFromNote(Note note)
		{
			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = null;

			foreach (UIElement uiElem in this.ControlUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.MonthAreaUIElement)
					monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)uiElem;
			}
			
			if (monthAreaUIElement == null)
				return null;

			foreach (UIElement uiElem in monthAreaUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.WeekUIElement)
				{
					MonthViewSingle.WeekUIElement weekUIElement = (MonthViewSingle.WeekUIElement)uiElem;
				
					foreach (UIElement weekUIElem in weekUIElement.ChildElements)
					{
						if (weekUIElem is MonthViewSingle.DayUIElement)
						{
							MonthViewSingle.DayUIElement dayUIElement = (MonthViewSingle.DayUIElement)weekUIElem;
				
							foreach (UIElement dayUIElem in dayUIElement.ChildElements)
							{
								if (dayUIElem is MonthViewSingle.NoteUIElement)
								{
									MonthViewSingle.NoteUIElement noteUIElement = (MonthViewSingle.NoteUIElement)dayUIElem;
									if (noteUIElement.Note == note)
										return dayUIElem;
								}
							}
						}
					}
				}
			}
			return null;
		}
		#endregion GetUIElementFromNote

		#region IsScrollDateWithinRange
		/// <summary>
		/// Determines if the scroll date is within range of calendar MinDate and MaxDate properties
		/// </summary>
		/// <param name="date">The first visible date in a given direction (forward or backward)</param>
		/// <param name="backward">True if calcualting previous date; false if calculating next date</param>
		/// <returns>True if the scroll date is in range; false otherwise</returns>
		protected override bool IsScrollDateWithinRange(DateTime date, bool backward)
		{
			// Both bounds are compared week-aligned. Any scroll whose target week contains MinDate
			// or MaxDate is still allowed, even when the target date itself lies slightly outside.
			if (backward)
			{
				DateTime correctedDate = this.GetFirstVisibleDateInWeekFromDate(date);
				
				if (correctedDate <  this.GetFirstVisibleDateInWeekFromDate(this.CalendarInfo.MinDate))
					return false;

				return true;
			}
			else
			{
				DateTime correctedDate = this.GetFirstVisibleDateInWeekFromDate(date);
			
				if (correctedDate > this.GetFirstVisibleDateInWeekFromDate(this.CalendarInfo.MaxDate))
					return false;

				return true;
			}
		}
		#endregion IsScrollDateWithinRange

		#region GetFirstVisibleDateInWeekFromDate
		/// <summary>
		/// Determines the first visible date of a week
		/// </summary>
		/// <param name="date">The date used to find the first visible date in the week</param>
		/// <returns>A DateTime corresponding to the first visible date in the week</returns>
		protected override DateTime GetFirstVisibleDateInWeekFromDate(DateTime date)
		{
			// Same week-start rule as GetFirstVisibleDayAsDateTime, but applied to any date and
			// without caching. The result is the date itself or up to six days earlier.
			DayOfWeek dow = this.CalendarInfo.DaysOfWeek.GetFirstVisibleDay();

			if (dow.DayOfTheWeek == DayOfWeekEnum.Saturday || dow.DayOfTheWeek == DayOfWeekEnum.Sunday)
			{
				// this means the first visible week day is one of the weekend days.
				// if weekends are to be compressed then we need to get the first
				// visible weekday to use further.

				if (this.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed)
					dow = this.CalendarInfo.DaysOfWeek.GetNextVisibleDay(DayOfWeekEnum.Sunday);
			}

			// Keep subtracting a day until we the day of the week we're supposed to start with
			TimeSpan timeSpan = new TimeSpan(1, 0, 0, 0, 0);

			// The loop keeps the time of day of the input date, so callers compare with .Date or
			// RemoveTime where needed.
			for (int i = 0; i < 7; i++)
			{
				if (date.DayOfWeek == (System.DayOfWeek)(int)dow.DayOfTheWeek)
					break;

				date = date.Subtract(timeSpan);
			}

			return date;
		}
		#endregion GetFirstVisibleDateInWeekFromDate

		#region GetAppointmentTimeFromPoint
		/// <summary>
		/// Determines if the passed in position resides over a time area in month view displaying appointments
		/// </summary>
		/// <param name="x">x-coordinate</param>
		/// <param name="y">y-coordinate</param>
		/// <returns>The UIElement that resides at passed in position or null if no element is found</returns>
		protected override UIElement GetAppointmentTimeFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);
			UIElement uiElement = this.ControlUIElement.ElementFromPoint(pt);
			if (uiElement != null)
			{
				// The search starts at the parent, so a hit directly on a time element is not
				// returned itself, only an enclosing one.
				for (UIElement parent = uiElement.Parent; parent != null; parent = parent.Parent)
				{
					if (parent is MonthViewSingle.SingleDayAppointmentTimeRangeUIElement || parent is MonthViewSingle.MultiDayAppointmentTimeUIElement)
						return parent;
				}
			}
			return null;
		}
		#endregion GetAppointmentTimeFromPoint

		#region ScrollControl
		/// <summary>
		/// Scrolls the control forward or backward number of weeks specified
		/// </summary>
		/// <param name="numberOfWeeks">The number of weeks to scroll</param>
		/// <param name="backward">True is scrolling backward; false if scrolling forward</param>
		/// <param name="scrollEventType">An ScrollEvenType of the event that originated the call to this method</param>
		/// <param name="fireEvents">True to fire the BeforeScroll and AfterScroll events</param>
		/// <returns>True if the scroll operation succeeds; false otherwise</returns>
		protected internal override bool ScrollControl(int numberOfWeeks, bool backward, ScrollEventType scrollEventType, bool fireEvents)
		{
			// Any in-place edit is committed before the view moves, because the edited element
			// will be rebuilt for different days.
			if ( this.EditorInfoProvider.IsInEditMode )
				this.EditorInfoProvider.ExitEditMode(true);

			// The scrollbar value from before the change is kept in lastScrollValue.
			// OnScrollValueChanged uses it to put the thumb back when the scroll is cancelled.
			int oldValue = this.scrollBar.Value;
			// The distance is always in whole weeks, so firstVisibleDay keeps its weekday. For
			// example, 3 weeks moves it by 21 days.
			int diff = numberOfWeeks * 7;

			DateTime newDate;

			if (!backward)
				newDate = this.firstVisibleDay.AddDays((double)diff);
			else
				newDate = this.firstVisibleDay.Subtract(TimeSpan.FromDays((double)diff));
			
			// A rejected date sets scrollActionCanceled, which makes the next value-change
			// notification restore the previous thumb position.
			if (!this.IsScrollDateWithinRange(newDate, backward))
			{
				this.scrollActionCanceled = true;
				return false;
			}

			if (fireEvents == true)
			{
				if (!backward)
				{
					BeforeScrollEventArgs beforeScrollEventArgs = new BeforeScrollEventArgs(this, scrollEventType);
					OnBeforeScroll(beforeScrollEventArgs);
					
					if (beforeScrollEventArgs.Cancel)
						return false;

					// The thumb only approximates dates. Past the earliest thumb date it is pinned
					// to Minimum, past the latest to Maximum, and otherwise it moves by the week
					// count, clamped to the bar's range.
					if (newDate <= this.GetEarliestThumbDate())
						this.scrollBar.Value = this.scrollBar.Minimum;
					else if (this.scrollBar.Value + numberOfWeeks <= this.scrollBar.Maximum)
						this.scrollBar.Value = this.scrollBar.Value + numberOfWeeks;
					else
						this.scrollBar.Value = this.scrollBar.Maximum;
				}
				else
				{
					BeforeScrollEventArgs beforeScrollEventArgs = new BeforeScrollEventArgs(this, scrollEventType);
					OnBeforeScroll(beforeScrollEventArgs);
					
					if (beforeScrollEventArgs.Cancel)
						return false;

					if (newDate >= this.GetLatestThumbDate())
						this.scrollBar.Value = this.scrollBar.Maximum;
					else if (this.scrollBar.Value - numberOfWeeks >= this.scrollBar.Minimum)
						this.scrollBar.Value = this.scrollBar.Value - numberOfWeeks;
					else
						this.scrollBar.Value = this.scrollBar.Minimum;
				}
			}
			else
			{
				if (!backward)
				{
					if (newDate <= this.GetEarliestThumbDate())
						this.scrollBar.Value = this.scrollBar.Minimum;
					else if (this.scrollBar.Value + numberOfWeeks <= this.scrollBar.Maximum)
						this.scrollBar.Value = this.scrollBar.Value + numberOfWeeks;
					else
						this.scrollBar.Value = this.scrollBar.Maximum;
				}
				else
				{
					if (newDate >= this.GetLatestThumbDate())
						this.scrollBar.Value = this.scrollBar.Maximum;
					else if (this.scrollBar.Value - numberOfWeeks >= this.scrollBar.Minimum)
						this.scrollBar.Value = this.scrollBar.Value - numberOfWeeks;
					else
						this.scrollBar.Value = this.scrollBar.Minimum;
				}	
			}

			this.lastScrollValue = oldValue;
			
			// Assign directly to this.firstVisibleDay.
			// This allows us to scroll outside the date range before it adjusts the first visible day.
			this.firstVisibleDay = newDate;
			// Clearing the recalc flag stops GetFirstVisibleDayAsDateTime from snapping the view
			// back to the active day's month.
			this.recalcFirstVisibleDay = false;

			this.ControlUIElement.DirtyChildElements(true);

			// AfterScroll is raised only after the elements are dirtied, so handlers see the new
			// first visible day.
			if (fireEvents == true)
			{
				AfterScrollEventArgs afterScrollEventArgs = new AfterScrollEventArgs(this, scrollEventType);
				OnAfterScroll(afterScrollEventArgs);
			}
			return true;
		}
		#endregion ScrollControl

		#region SetThumbPositionFromDate
		/// <summary>
		/// Sets the scrollbar thumb based upon the date given.
		/// </summary>
		/// <param name="firstVisibleDate">The date used in calculating the thumb position</param>
		private void SetThumbPositionFromDate(DateTime firstVisibleDate)
		{
			// The thumb's middle stands for firstScrollDate, and each step away from it is one
			// week. With Maximum 109 and Minimum 0 the middle is 54. A date 22 days later gives 22
			// / 7 = 3 and a value of 57.
			TimeSpan ts = firstVisibleDate.Subtract(this.firstScrollDate);
			int middleThumb = (this.scrollBar.Maximum - this.scrollBar.Minimum)/2;
			// Integer division truncates toward zero, so -10 days gives -1 week, not -2.
			int change = ts.Days / 7;

			// calculate which thumbnail date we should be on
			if (ts.Days > 0)
				this.scrollBar.Value = Math.Min(middleThumb + change, this.scrollBar.Maximum);
			else if (ts.Days < 0)
				this.scrollBar.Value = Math.Max(middleThumb + change, this.scrollBar.Minimum);
		}
		#endregion SetThumbPositionFromDate

		#endregion Base Overrides

		#region Appearance Resolution

		#region ResolveDayOfWeekHeaderAppearance
		/// <summary>
		/// Resolves the appearance of a day of week header.
		/// </summary>
		/// <param name="dayOfWeek">The day of week whose header is resolved</param>
		/// <param name="appData">The appearance data being resolved</param>
		/// <param name="requestedProps">The properties still to be resolved</param>
		protected internal override void ResolveDayOfWeekHeaderAppearance(ref DayOfWeek dayOfWeek, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// The cast guards the CalendarLook lookup against DayOfTheWeek values outside the
			// seven weekdays.
			if (this.CalendarLook != null && dayOfWeek != null && (int)dayOfWeek.DayOfTheWeek < 7)
				this.CalendarLook.ResolveDayOfWeekHeaderAppearance(dayOfWeek.DayOfTheWeek, ref appData, ref requestedProps);

			// Each fallback applies only when the property is requested and still unset, and then
			// removes it from the request so later resolvers leave it alone.
			if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				appData.BackColor = SystemColors.ControlLight;
				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				appData.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			// Text alignment is also forced when the value is Default, even if it was resolved
			// earlier, so headers are centred unless an explicit alignment was given.
			if (((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign)) || appData.TextHAlign == HAlign.Default)
			{
				appData.TextHAlign = HAlign.Center;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if (((requestedProps & AppearancePropFlags.TextVAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign)) || appData.TextVAlign == VAlign.Default)
			{
				appData.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
			{
				appData.BorderColor = Color.Black;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ((requestedProps & AppearancePropFlags.BorderAlpha) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderAlpha))
			{
				appData.BorderAlpha = Alpha.Opaque;
				requestedProps &= ~AppearancePropFlags.BorderAlpha;
			}

			this.ResolveRemainingFontSettings(ref appData, ref requestedProps);
		}
		#endregion ResolveDayOfWeekHeaderAppearance

		#region ResolveDayAppearance
		/// <summary>
		/// Resolves the appearance of a day.
		/// </summary>
		/// <param name="date">The date of the day</param>
		/// <param name="appData">The appearance data being resolved</param>
		/// <param name="requestedProps">The properties still to be resolved</param>
		protected internal override void ResolveDayAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			bool isAlternateMonth = this.IsDayInAlternateMonth(date);

			if (this.CalendarLook != null)
			{
				// These defaults are handed to CalendarLook as the lowest-priority values. They
				// are used only where no look appearance supplies a value.
				AppearanceData defaultAppData = new AppearanceData();
				defaultAppData.BorderColor = SystemColors.ControlText;
				defaultAppData.BorderAlpha = Alpha.Opaque;
				defaultAppData.TextHAlign = HAlign.Right;
				defaultAppData.TextVAlign = VAlign.Middle;

				// In the Office2003 style, day backgrounds alternate by month using the working
				// and non-working slot colours.
				if (this.CalendarLook.ViewStyle == ViewStyle.Office2003)
					defaultAppData.BackColor = isAlternateMonth ? Outlook2003Colors.NonWorkingHourTimeSlotBackColor : Outlook2003Colors.WorkingHourTimeSlotBackColor;

				this.CalendarLook.ResolveDayAppearance(date, ref appData, ref requestedProps, false, this.IsDayActive(date), false, isAlternateMonth, this.CalendarInfo, ref defaultAppData);
			}

			if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				if (!isAlternateMonth)
					appData.BackColor = SystemColors.Window;
				else
					appData.BackColor = SystemColors.ControlLight;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				appData.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
			{
				appData.BorderColor = SystemColors.WindowText;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ((requestedProps & AppearancePropFlags.BorderAlpha) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderAlpha))
			{
				appData.BorderAlpha = Alpha.Opaque;
				requestedProps &= ~AppearancePropFlags.BorderAlpha;
			}

			if ((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
			{
				appData.TextHAlign = HAlign.Right;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ((requestedProps & AppearancePropFlags.TextVAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
			{
				appData.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			this.ResolveRemainingFontSettings(ref appData, ref requestedProps);

			// Font and BackColor2 are removed from the request at the end, so no later resolver
			// supplies them for a day.
			requestedProps &= ~(AppearancePropFlags.FontData | AppearancePropFlags.BackColor2);
		}
		#endregion ResolveDayAppearance

		#region ResolveDayHeaderAppearance
		/// <summary>
		/// Resolves the appearance of a day header.
		/// </summary>
		/// <param name="date">The date of the day</param>
		/// <param name="appData">The appearance data being resolved</param>
		/// <param name="requestedProps">The properties still to be resolved</param>
		protected internal override void ResolveDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			bool isAlternateMonth = this.IsDayInAlternateMonth(date);

			if (this.CalendarLook != null)
			{
				AppearanceData defaultAppData = new AppearanceData();
				defaultAppData.BorderColor = SystemColors.ControlText;
				defaultAppData.BorderAlpha = Alpha.Opaque;
				defaultAppData.TextHAlign = HAlign.Right;
				defaultAppData.TextVAlign = VAlign.Middle;
				defaultAppData.ImageHAlign = HAlign.Left;
				defaultAppData.ImageVAlign = VAlign.Middle;

				if (this.CalendarLook.ViewStyle == ViewStyle.Office2003)
				{
					defaultAppData.BackColor = isAlternateMonth ? Outlook2003Colors.NonWorkingHourTimeSlotBackColor : Outlook2003Colors.WorkingHourTimeSlotBackColor;

					// Today's header gets a gradient
					if (date.Date == DateTime.Today)
					{
						if (this.ThemesActive)
							defaultAppData.BackColor2 = Outlook2003Colors.GetTodayHeaderBackColor2(defaultAppData.BackColor);
						else
							defaultAppData.BackColor2 = SystemColors.Control;

						defaultAppData.BackGradientStyle = GradientStyle.Vertical;
					}
				}

				this.CalendarLook.ResolveDayHeaderAppearance(date, ref appData, ref requestedProps, false, this.IsDayActive(date), isAlternateMonth, this.CalendarInfo, ref defaultAppData);
			}

			if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				if (!isAlternateMonth)
					appData.BackColor = SystemColors.Window;
				else
					appData.BackColor = SystemColors.ControlLight;

				requestedProps &= ~AppearancePropFlags.BackColor;
			}

			if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				appData.ForeColor = SystemColors.ControlText;
				requestedProps &= ~AppearancePropFlags.ForeColor;
			}

			if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
			{
				appData.BorderColor = SystemColors.WindowText;
				requestedProps &= ~AppearancePropFlags.BorderColor;
			}

			if ((requestedProps & AppearancePropFlags.BorderAlpha) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderAlpha))
			{
				appData.BorderAlpha = Alpha.Opaque;
				requestedProps &= ~AppearancePropFlags.BorderAlpha;
			}

			if ((requestedProps & AppearancePropFlags.TextHAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextHAlign))
			{
				appData.TextHAlign = HAlign.Right;
				requestedProps &= ~AppearancePropFlags.TextHAlign;
			}

			if ((requestedProps & AppearancePropFlags.TextVAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
			{
				appData.TextVAlign = VAlign.Middle;
				requestedProps &= ~AppearancePropFlags.TextVAlign;
			}

			this.ResolveRemainingFontSettings(ref appData, ref requestedProps);
		}
		#endregion ResolveDayHeaderAppearance

		#region ResolveSelectedDayHeaderAppearance
		/// <summary>
		/// Resolves the appearance of the header of a selected day.
		/// </summary>
		/// <param name="date">The date of the day</param>
		/// <param name="appData">The appearance data being resolved</param>
		/// <param name="requestedProps">The properties still to be resolved</param>
		protected internal override void ResolveSelectedDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			// For a selected header, only image alignment is defaulted, and nothing is resolved
			// without a CalendarLook.
			AppearanceData defaultAppData = new AppearanceData();
			defaultAppData.ImageHAlign = HAlign.Left;
			defaultAppData.ImageVAlign = VAlign.Middle;

			if (this.CalendarLook != null)
				this.CalendarLook.ResolveDayHeaderAppearance(date, ref appData, ref requestedProps, true, this.IsDayActive(date), this.IsDayInAlternateMonth(date), this.CalendarInfo, ref defaultAppData);
		}
		#endregion ResolveSelectedDayHeaderAppearance

		#region ResolveWeekHeaderAppearance
		/// <summary>
		/// Resolves the appearance of the week header of the week containing the date.
		/// </summary>
		/// <param name="date">A date in the week</param>
		/// <param name="appData">The appearance data being resolved</param>
		/// <param name="requestedProps">The properties still to be resolved</param>
		internal void ResolveWeekHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			if (this.CalendarLook != null)
			{
				AppearanceData defaultAppData = new AppearanceData();
				defaultAppData.BackColor = SystemColors.ControlLight;
				defaultAppData.BorderAlpha = Alpha.Opaque;

				Week week = this.CalendarInfo.GetWeek(date);
				// The week number and the date's calendar year are passed to CalendarLook. A week
				// that crosses New Year resolves under the year of the given date.
				this.CalendarLook.ResolveWeekHeaderAppearance(week.WeekNumber, date.Year, ref appData, ref requestedProps, ref defaultAppData);
			}

			this.ResolveRemainingFontSettings(ref appData, ref requestedProps);
		}
		#endregion ResolveWeekHeaderAppearance

		#region ResolveSelectedDayAppearance
		/// <summary>
		/// Resolves the appearance of a selected day.
		/// </summary>
		/// <param name="date">The date of the day</param>
		/// <param name="appData">The appearance data being resolved</param>
		/// <param name="requestedProps">The properties still to be resolved</param>
		protected internal override void ResolveSelectedDayAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
		{
			if (this.CalendarLook != null)
				this.CalendarLook.ResolveDayAppearance(date, ref appData, ref requestedProps, true, this.IsDayActive(date), false, this.IsDayInAlternateMonth(date), this.CalendarInfo);
		}
		#endregion ResolveSelectedDayAppearance

		#endregion Appearance Resolution

		#region Internal Helpers

		#region GetNumberOfVisibleHeaders
		/// <summary>
		/// Returns the number of day of week headers that are displayed
		/// </summary>
		internal int GetNumberOfVisibleHeaders()
		{
			if (this.CalendarInfo == null || this.CalendarInfo.DaysOfWeek == null || this.CalendarInfo.DaysOfWeek.GetFirstVisibleDay() == null)
				return 0;

			int count = 0;

			// Each visible weekday has one header. A compressed weekend with both days visible
			// shares one, so a full week shows 7 - 1 = 6 headers.
			for (int i = 0; i < 7; i++)
			{
				if (this.CalendarInfo.DaysOfWeek[(DayOfWeekEnum)i].Visible)
					count++;
			}

			// Saturday and Sunday share a single header when the weekend is compressed
			if (this.WeekendDisplayStyle == WeekendDisplayStyleEnum.Compressed &&
				this.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Saturday].Visible &&
				this.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday].Visible)
				count--;

			return count;
		}
		#endregion GetNumberOfVisibleHeaders

		#region GetActualFirstVisibleDayOfWeek
		internal System.DayOfWeek GetActualFirstVisibleDayOfWeek()
		{
			return this.firstVisibleDay.DayOfWeek;
		}
		#endregion GetActualFirstVisibleDayOfWeek

		#region GetFirstVisibleDayAsDateTime
		/// <summary>
		/// Returns the first visible day as a DateTime, recalculating it from the active day when needed
		/// </summary>
		internal DateTime GetFirstVisibleDayAsDateTime()
		{
			// Once computed, or once set by scrolling, the stored day is returned until something
			// sets recalcFirstVisibleDay again.
			if (!this.recalcFirstVisibleDay)
				return this.firstVisibleDay;

			DateTime activeDate = new DateTime();

			// Without CalendarInfo, today is used and stored, but the recalc flag stays set so a
			// later call can compute the real day.
			if (this.CalendarInfo != null)
				activeDate = this.CalendarInfo.ActiveDay.Date;
			else
			{
				this.firstVisibleDay = DateTime.Today;
				return DateTime.Today;
			}

			// The view starts from the first of the active day's month. For example, with March 15
			// active and weeks starting Monday, it steps back from March 1 to the closest Monday
			// on or before it.
			DateTime date = new DateTime(activeDate.Year, activeDate.Month, 1);

			DayOfWeek firstVisibleDow = this.CalendarInfo.DaysOfWeek.GetFirstVisibleDay();

			// With no visible weekday there is no week start to align to, so the active date is
			// returned and nothing is cached.
			if (firstVisibleDow == null)
				return this.CalendarInfo.ActiveDay.Date;

			System.DayOfWeek startDayOfWeek = (System.DayOfWeek)firstVisibleDow.DayOfTheWeek;

			// A compressed weekend cannot begin a row, so a Saturday or Sunday start becomes the
			// first visible day after Sunday.
			if (this.InternalGetWeekendDisplayStyle() == WeekendDisplayStyleEnum.Compressed)
			{
				if (startDayOfWeek == System.DayOfWeek.Saturday || startDayOfWeek == System.DayOfWeek.Sunday)
				{
					firstVisibleDow = this.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday];
					firstVisibleDow = this.CalendarInfo.DaysOfWeek.GetNextVisibleDay(firstVisibleDow.DayOfTheWeek);

					// If no weekday after Sunday is visible, the active date itself becomes the
					// first visible day.
					if (firstVisibleDow == null)
					{
						this.firstVisibleDay = activeDate;
						return activeDate;
					}

					startDayOfWeek = (System.DayOfWeek)firstVisibleDow.DayOfTheWeek;
				}
			}

			// Seven steps are enough to reach any weekday from the first of the month.
			for (int i = 1; i <= 7; i++)
			{
				if (date.DayOfWeek == startDayOfWeek)
					break;

				date = date.Subtract(TimeSpan.FromDays(1));
			}

			this.firstVisibleDay = date;
			this.recalcFirstVisibleDay = false;

			return date;
		}
		#endregion GetFirstVisibleDayAsDateTime

		#region InternalSetFirstVisibleDay
		internal void InternalSetFirstVisibleDay(DateTime date)
		{
			this.firstVisibleDay = date;
			this.recalcFirstVisibleDay = false;
		}
		#endregion InternalSetFirstVisibleDay

		#region IsDayInAlternateMonth
		/// <summary>
		/// Returns true if the date falls in a month whose parity differs from the current month
		/// </summary>
		internal bool IsDayInAlternateMonth(DateTime date)
		{
			// Alternation is by odd and even month number relative to today's month, not the
			// displayed month. For example, with today in April (even), days in May and March are
			// alternate, and days in April and June are not.
			int todayParity = DateTime.Today.Month % 2;
			int dateParity = date.Month % 2;

			if (todayParity != dateParity)
				return true;

			return false;
		}
		#endregion IsDayInAlternateMonth

		#region FindDayUIElement
		/// <summary>
		/// Returns the DayUIElement displaying the given date or null
		/// </summary>
		internal MonthViewSingle.DayUIElement FindDayUIElement(DateTime date)
		{
			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = null;

			foreach (UIElement uiElem in this.ControlUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.MonthAreaUIElement)
				{
					monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)uiElem;
					break;
				}
			}

			if (monthAreaUIElement == null)
				return null;

			// Days are matched by year, month and day only, so a date with a time of day still
			// finds its cell.
			foreach (UIElement weekElem in monthAreaUIElement.ChildElements)
			{
				if (weekElem is MonthViewSingle.WeekUIElement)
				{
					foreach (UIElement dayElem in weekElem.ChildElements)
					{
						if (dayElem is MonthViewSingle.DayUIElement)
						{
							MonthViewSingle.DayUIElement dayUIElement = (MonthViewSingle.DayUIElement)dayElem;

							if (date.Year == dayUIElement.Date.Year &&
								date.Month == dayUIElement.Date.Month &&
								date.Day == dayUIElement.Date.Day)
								return dayUIElement;
						}
					}
				}
			}

			return null;
		}
		#endregion FindDayUIElement

		#region GetSelectableItem
		/// <summary>
		/// Returns the day that the given keyboard action navigates to
		/// </summary>
		internal ISelectableItem GetSelectableItem(UltraMonthViewSingleAction action, bool controlKeyDown, bool ShiftKeyDown)
		{
			Day day = null;
			// Navigation is relative to the active day, and each case returns null when
			// CalendarInfo has no Day for the target date.
			DateTime date = this.CalendarInfo.ActiveDay.Date;

			switch (action)
			{
				case UltraMonthViewSingleAction.NextDay:
					date = this.GetNextVisibleDay(date);
					day = this.CalendarInfo.GetDay(date, true);
					if (day != null)
						return day;
					break;

				case UltraMonthViewSingleAction.PreviousDay:
					date = this.GetPreviousVisibleDay(date);
					day = this.CalendarInfo.GetDay(date, true);
					if (day != null)
						return day;
					break;

				case UltraMonthViewSingleAction.SameDayOfWeekInNextWeek:
					// Moving by a whole week keeps the weekday. For example, Wednesday goes to
					// next Wednesday.
					date = date.AddDays(7);
					day = this.CalendarInfo.GetDay(date, true);
					if (day != null)
						return day;
					break;

				case UltraMonthViewSingleAction.SameDayOfWeekInPreviousWeek:
				{
					TimeSpan oneWeek = new TimeSpan(7, 0, 0, 0, 0);
					date = date.Subtract(oneWeek);
					day = this.CalendarInfo.GetDay(date, true);
					if (day != null)
						return day;
				}
					break;

				case UltraMonthViewSingleAction.FirstDayInWeek:
				{
					System.DayOfWeek firstDayOfWeek = this.GetActualFirstVisibleDayOfWeek();
					TimeSpan oneDay = new TimeSpan(1, 0, 0, 0, 0);

					for (int i = 0; i < 7; i++)
					{
						date = date.Subtract(oneDay);
						if (date.DayOfWeek == firstDayOfWeek)
							break;
					}

					day = this.CalendarInfo.GetDay(date, true);
					if (day != null)
						return day;
				}
					break;

				case UltraMonthViewSingleAction.LastDayInWeek:
				{
					// The last weekday of the week is taken from the last visible day in the view.
					System.DayOfWeek lastDayOfWeek = this.GetLastVisibleDayAsDateTime().DayOfWeek;

					for (int i = 0; i < 7; i++)
					{
						date = date.AddDays(1);
						if (date.DayOfWeek == lastDayOfWeek)
							break;
					}

					day = this.CalendarInfo.GetDay(date, true);
					if (day != null)
						return day;
				}
					break;

				case UltraMonthViewSingleAction.ToggleDaySelection:
					// Toggling acts on the active day itself, without moving.
					return this.CalendarInfo.ActiveDay;
			}

			return null;
		}
		#endregion GetSelectableItem

		#region GetNextVisibleActivity
		/// <summary>
		/// Returns the next (or previous) visible activity relative to the pivot item
		/// </summary>
		internal ISelectableItem GetNextVisibleActivity(bool previous)
		{
			// Make sure the first visible day is up to date
			this.GetFirstVisibleDayAsDateTime();

			// A day pivot searches from the top of that day, or from its bottom when searching
			// backward. An activity pivot searches from the
			// pixel just past its element, in the direction of travel.
			if (this.pivotItem is Day)
			{
				Day day = this.pivotItem as Day;
				return this.GetNextVisibleActivity(day.Date, previous);
			}

			UIElement element = null;

			if (this.pivotItem is Appointment)
			{
				Appointment appointment = this.pivotItem as Appointment;

				// Multi-day elements are looked up first, because an appointment is drawn either
				// as a multi-day bar or as a single-day entry.
				element = this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.MultiDayAppointmentUIElement), appointment);
				if (element == null)
					element = this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.SingleDayAppointmentUIElement), appointment);

				// An activity that is not currently drawn yields null. The Tab handler then wraps
				// to the first or last visible day.
				if (element != null)
				{
					if (previous)
						return this.GetPreviousVisibleActivity(appointment.StartDateTime, new Point(element.Rect.Left, element.Rect.Top - 1));

					return this.GetNextVisibleActivity(appointment.StartDateTime, new Point(element.Rect.Left, element.Rect.Bottom + 1));
				}
			}
			else if (this.pivotItem is Holiday)
			{
				Holiday holiday = this.pivotItem as Holiday;

				element = this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.MultiDayHolidayUIElement), holiday);
				if (element == null)
					element = this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.SingleDayHolidayUIElement), holiday);

				if (element != null)
				{
					if (previous)
						return this.GetPreviousVisibleActivity(holiday.StartDate, new Point(element.Rect.Left, element.Rect.Top - 1));

					return this.GetNextVisibleActivity(holiday.StartDate, new Point(element.Rect.Left, element.Rect.Bottom + 1));
				}
			}
			else if (this.pivotItem is Note)
			{
				Note note = this.pivotItem as Note;

				element = this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.NoteUIElement), note);

				if (element != null)
				{
					if (previous)
						return this.GetPreviousVisibleActivity(note.Date, new Point(element.Rect.Left, element.Rect.Top - 1));

					return this.GetNextVisibleActivity(note.Date, new Point(element.Rect.Left, element.Rect.Bottom + 1));
				}
			}

			return null;
		}

		/// <summary>
		/// Returns the next (or previous) visible activity starting at the top (or, for previous, the bottom) of the given day
		/// </summary>
		internal ISelectableItem GetNextVisibleActivity(DateTime startDate, bool previous)
		{
			// A start day that is not on screen gives null rather than searching off-screen days.
			MonthViewSingle.DayUIElement dayElement = this.FindDayUIElement(startDate);

			if (dayElement == null)
				return null;

			if (previous)
				return this.GetPreviousVisibleActivity(startDate, new Point(dayElement.Rect.Left, dayElement.Rect.Bottom));

			return this.GetNextVisibleActivity(startDate, new Point(dayElement.Rect.Left, dayElement.Rect.Top));
		}

		/// <summary>
		/// Searches forward from the given date and point for the next visible activity
		/// </summary>
		internal ISelectableItem GetNextVisibleActivity(DateTime startDate, Point startPoint)
		{
			// The forward search walks visible days from startDate to the last visible day. On
			// each day that has activities it probes one pixel at a time down the day's centre
			// column.
			DateTime date = RemoveTime(startDate);
			DateTime lastDate = RemoveTime(this.GetLastVisibleDayAsDateTime());

			while (date <= lastDate)
			{
				if (this.CalendarInfo.DoesDateRangeHaveVisibleActivity(date))
				{
					MonthViewSingle.DayUIElement dayElement = this.FindDayUIElement(date);

					if (dayElement != null)
					{
						// Only the centre column is probed, so an activity drawn without covering
						// that column is not found.
						int x = dayElement.Rect.Left + dayElement.Rect.Width / 2;
						int startY = dayElement.Rect.Top;

						// On the starting day, probing begins at startPoint. The caller passes
						// just below the current pivot element, so the pivot and anything above it
						// are skipped.
						if (RemoveTime(startDate) == RemoveTime(date))
							startY = startPoint.Y;

						for (int y = startY; y < dayElement.Rect.Bottom; y++)
						{
							Appointment appointment = this.GetAppointmentFromPoint(x, y);
							// Only activities whose start falls on this day count. A multi-day bar
							// is therefore visited once, on its start day, and not again on each
							// later day it covers.
							if (appointment != null && appointment != this.pivotItem && RemoveTime(appointment.StartDateTime) == RemoveTime(dayElement.Date))
								return appointment;

							Holiday holiday = this.GetHolidayFromPoint(x, y);
							if (holiday != null && holiday != this.pivotItem && RemoveTime(holiday.StartDate) == RemoveTime(dayElement.Date))
								return holiday;

							Note note = this.GetNoteFromPoint(x, y);
							if (note != null && note != this.pivotItem && RemoveTime(note.Date) == RemoveTime(dayElement.Date))
								return note;
						}
					}
				}

				// GetNextVisibleDay skips hidden days. A result past the last visible day ends the
				// search with no match.
				date = this.GetNextVisibleDay(date);

				if (date > lastDate)
					return null;
			}

			return null;
		}
		#endregion GetNextVisibleActivity

		#region GetPreviousVisibleActivity
		/// <summary>
		/// Searches backward from the given date and point for the previous visible activity
		/// </summary>
		internal ISelectableItem GetPreviousVisibleActivity(DateTime startDate, Point startPoint)
		{
			// This mirrors the forward search: it walks from startDate back to the first visible
			// day and probes from the bottom of each day upward.
			DateTime date = RemoveTime(startDate);
			DateTime firstDate = RemoveTime(this.GetFirstVisibleDayAsDateTime());

			while (date >= firstDate)
			{
				if (this.CalendarInfo.DoesDateRangeHaveVisibleActivity(date))
				{
					MonthViewSingle.DayUIElement dayElement = this.FindDayUIElement(date);

					if (dayElement != null)
					{
						int x = dayElement.Rect.Left + dayElement.Rect.Width / 2;
						int startY = dayElement.Rect.Bottom;

						if (RemoveTime(startDate) == RemoveTime(date))
							startY = startPoint.Y;

						// The loop stops before Rect.Top, so the top pixel row of a day is never
						// probed.
						for (int y = startY; y > dayElement.Rect.Top; y--)
						{
							Appointment appointment = this.GetAppointmentFromPoint(x, y);
							if (appointment != null && appointment != this.pivotItem && RemoveTime(appointment.StartDateTime) == RemoveTime(dayElement.Date))
								return appointment;

							Holiday holiday = this.GetHolidayFromPoint(x, y);
							if (holiday != null && holiday != this.pivotItem && RemoveTime(holiday.StartDate) == RemoveTime(dayElement.Date))
								return holiday;

							Note note = this.GetNoteFromPoint(x, y);
							if (note != null && note != this.pivotItem && RemoveTime(note.Date) == RemoveTime(dayElement.Date))
								return note;
						}
					}
				}

				date = this.GetPreviousVisibleDay(date);

				if (date < firstDate)
					return null;
			}

			return null;
		}
		#endregion GetPreviousVisibleActivity

		#region IsWeekendDay
		internal bool IsWeekendDay(DateTime date)
		{
			if (date.DayOfWeek == System.DayOfWeek.Sunday || date.DayOfWeek == System.DayOfWeek.Saturday)
				return true;

			return false;
		}
		#endregion IsWeekendDay

		#region GetDayUIElementFromPoint
		/// <summary>
		/// Returns the DayUIElement located at the given position or null
		/// </summary>
		internal MonthViewSingle.DayUIElement GetDayUIElementFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);

			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)
				this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.MonthAreaUIElement));

			if (monthAreaUIElement == null)
				return null;

			foreach (UIElement uiElem in monthAreaUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.WeekUIElement)
				{
					MonthViewSingle.WeekUIElement weekUIElement = (MonthViewSingle.WeekUIElement)uiElem;

					foreach (UIElement weekUIElem in weekUIElement.ChildElements)
					{
						if (weekUIElem is MonthViewSingle.DayUIElement)
						{
							MonthViewSingle.DayUIElement dayUIElement = (MonthViewSingle.DayUIElement)weekUIElem;

							// The day hit test walks the element tree instead of using
							// ElementFromPoint. It therefore still finds the day when the point is
							// over an activity drawn inside it.
							if (dayUIElement.PointInElement(pt, false))
								return dayUIElement;
						}
					}
				}
			}

			return null;
		}
		#endregion GetDayUIElementFromPoint

		#region GetWeekNumberUIElementFromPoint
		/// <summary>
		/// Returns the WeekNumberUIElement located at the given position or null
		/// </summary>
		internal MonthViewSingle.WeekNumberUIElement GetWeekNumberUIElementFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);

			MonthViewSingle.PreWeekAreaUIElement preWeekAreaUIElement = (MonthViewSingle.PreWeekAreaUIElement)
				this.mainElement.GetDescendant(typeof(MonthViewSingle.PreWeekAreaUIElement));

			if (preWeekAreaUIElement == null)
				return null;

			foreach (UIElement uiElem in preWeekAreaUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.WeekNumberUIElement)
				{
					MonthViewSingle.WeekNumberUIElement weekNumberUIElement = (MonthViewSingle.WeekNumberUIElement)uiElem;

					if (weekNumberUIElement.PointInElement(pt))
						return weekNumberUIElement;
				}
			}

			return null;
		}
		#endregion GetWeekNumberUIElementFromPoint

		#region GetDayOfWeekHeaderUIElementFromPoint
		/// <summary>
		/// Returns the DayOfWeekHeaderUIElement located at the given position or null
		/// </summary>
		internal MonthViewSingle.DayOfWeekHeaderUIElement GetDayOfWeekHeaderUIElementFromPoint(int x, int y)
		{
			Point pt = new Point(x, y);

			MonthViewSingle.DayOfWeekHeaderAreaUIElement headerAreaUIElement = (MonthViewSingle.DayOfWeekHeaderAreaUIElement)
				this.mainElement.GetDescendant(typeof(MonthViewSingle.DayOfWeekHeaderAreaUIElement));

			if (headerAreaUIElement == null)
				return null;

			foreach (UIElement uiElem in headerAreaUIElement.ChildElements)
			{
				if (uiElem is MonthViewSingle.DayOfWeekHeaderUIElement)
				{
					MonthViewSingle.DayOfWeekHeaderUIElement headerUIElement = (MonthViewSingle.DayOfWeekHeaderUIElement)uiElem;

					if (headerUIElement.PointInElement(pt))
						return headerUIElement;
				}
			}

			return null;
		}
		#endregion GetDayOfWeekHeaderUIElementFromPoint

		#region GetResolvedBorderStyle
		internal UIElementBorderStyle GetResolvedBorderStyle()
		{
			// The Default border values resolve to these fixed styles: Inset for the control,
			// Solid for days, and RaisedSoft for day-of-week headers and week numbers.
			if (this.borderStyleValue == UIElementBorderStyle.Default)
				return UIElementBorderStyle.Inset;

			return this.borderStyleValue;
		}

		internal UIElementBorderStyle GetResolvedBorderStyleDay()
		{
			if (this.borderStyleDayValue == UIElementBorderStyle.Default)
				return UIElementBorderStyle.Solid;

			return this.borderStyleDayValue;
		}

		internal UIElementBorderStyle GetResolvedBorderStyleDayOfWeekHeader()
		{
			if (this.borderStyleDayOfWeekHeader == UIElementBorderStyle.Default)
				return UIElementBorderStyle.RaisedSoft;

			return this.borderStyleDayOfWeekHeader;
		}

		internal UIElementBorderStyle GetResolvedBorderStyleWeekNumber()
		{
			if (this.borderStyleWeekNumber == UIElementBorderStyle.Default)
				return UIElementBorderStyle.RaisedSoft;

			return this.borderStyleWeekNumber;
		}
		#endregion GetResolvedBorderStyle

		#region InternalGetWeekendDisplayStyle
		/// <summary>
		/// Returns the effective weekend display style; the weekend can only be compressed when both weekend days are visible
		/// </summary>
		internal WeekendDisplayStyleEnum InternalGetWeekendDisplayStyle()
		{
			// The weekend is only compressed when both Saturday and Sunday are visible. Otherwise
			// they are laid out as ordinary days whatever WeekendDisplayStyle says.
			if (!this.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Saturday].Visible || !this.CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday].Visible)
				return WeekendDisplayStyleEnum.Full;

			return this.WeekendDisplayStyle;
		}
		#endregion InternalGetWeekendDisplayStyle

		#region DirtyControlChildElements
		/// <summary>
		/// Dirties the child elements of the control's main element
		/// </summary>
		/// <param name="invalidate">True to invalidate the element</param>
		protected override void DirtyControlChildElements(bool invalidate)
		{
			this.mainElement.DirtyChildElements(invalidate);
		}
		#endregion DirtyControlChildElements

		#region GetDayPortionOfDisplayString
		/// <summary>
		/// Returns the day number together with the literal text that the long date pattern places directly beside the day
		/// </summary>
		internal string GetDayPortionOfDisplayString(int dayNumber)
		{
			try
			{
				// Dates are formatted with a day number and a label placed beside it. The label is
				// the quoted literal that the culture's long date pattern puts directly next to
				// the day, if there is one.
				char quote = '\'';
				string pattern = CultureInfo.CurrentCulture.DateTimeFormat.LongDatePattern;
				string dayText = dayNumber.ToString();

				// Without a quote character the pattern has no literal, so the plain number is
				// used.
				if (!UltraScheduleControlBase.ContainsChar(pattern, quote))
					return dayText;

				// Weekday names ("dddd", "ddd") are removed first so that their d's are not taken
				// for the day number. "dd" is then reduced to "d" so that one position marks the
				// day.
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dddd", string.Empty, ref pattern);
				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("ddd", string.Empty, ref pattern);

				if (!UltraScheduleControlBase.ContainsChar(pattern, 'd'))
					return dayText;

				UltraScheduleControlBase.ReplaceIfNotInsideLiteralString("dd", "d", ref pattern);

				int dayPos = -1;

				// The first unquoted 'd' is the day's position.
				for (int i = 0; i < pattern.Length; i++)
				{
					if (pattern[i] == 'd' && !this.IsPartOfLiteralString(pattern, 'd', i))
					{
						dayPos = i;
						break;
					}
				}

				int literalStart = -1;
				int literalEnd = -1;

				if (dayPos < pattern.Length - 1)
				{
					// Look for a literal after the day
					for (int i = dayPos + 1; i < pattern.Length; i++)
					{
						if (pattern[i] == quote && literalStart < 0)
							literalStart = i;

						if (pattern[i] == quote && i > literalStart)
						{
							literalEnd = i;
							break;
						}
					}

					// A literal is used only if it starts right after the day or ends right before
					// it. For example, with the pattern "d'.' MMMM yyyy" and day 5, the literal
					// starts just after the day and the result is "5.".
					if (literalStart > -1 && literalEnd > -1)
					{
						if (dayPos != literalStart - 1 && dayPos != literalEnd + 1)
							return dayText;

						string suffix = pattern.Substring(literalStart + 1, literalEnd - literalStart - 1);
						return dayText + suffix;
					}

					if (literalStart < 0 && literalEnd < 0)
					{
						// A prefix is searched for only when no literal follows the day and the
						// day is at least two characters in, which is the least room a quoted
						// literal before it could take.
						if (dayPos < 2)
							return dayText;

						// Look for a literal before the day
						for (int i = dayPos - 1; i >= 0; i--)
						{
							if (pattern[i] == quote && literalEnd < 0)
								literalEnd = i;

							if (pattern[i] == quote && i < literalEnd)
							{
								literalStart = i;
								break;
							}
						}

						if (literalStart > -1 && literalEnd > -1)
						{
							if (dayPos != literalStart - 1 && dayPos != literalEnd + 1)
								return dayText;

							string prefix = pattern.Substring(literalStart + 1, literalEnd - literalStart - 1);
							return prefix + dayText;
						}
					}
				}

				return dayText;
			}
			catch
			{
				return dayNumber.ToString();
			}
		}
		#endregion GetDayPortionOfDisplayString

		#region IsPartOfLiteralString
		/// <summary>
		/// Returns true if the given position lies inside a quoted literal of the text
		/// </summary>
		internal bool IsPartOfLiteralString(string text, char character, int pos)
		{
			char quote = '\'';
			int literalStart = -1;
			int literalEnd = -1;

			// Quotes are paired in order from the left: first with second, third with fourth. A
			// position counts as literal only when it lies strictly between a pair.
			for (int i = 0; i < text.Length; i++)
			{
				if (text[i] == quote && literalStart < 0)
					literalStart = i;

				if (text[i] == quote && i > literalStart)
					literalEnd = i;

				if (literalStart > -1 && literalEnd > -1)
				{
					if (literalStart < pos && literalEnd > pos)
						return true;

					literalStart = -1;
					literalEnd = -1;
				}
			}

			return false;
		}
		#endregion IsPartOfLiteralString

		#endregion Internal Helpers

		#region Reset Methods

		/// <summary>
		/// Resets the BorderStyleDayOfWeekHeader property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBorderStyleDayOfWeekHeader()
		{
			this.borderStyleDayOfWeekHeader = UIElementBorderStyle.Default;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the BorderStyleWeekNumber property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetBorderStyleWeekNumber()
		{
			this.borderStyleWeekNumber = UIElementBorderStyle.Default;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the YearDisplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetYearDisplayStyle()
		{
			this.yearDisplayStyle = YearDisplayStyleEnum.FirstDayOfYear;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the DayOfWeekHeaderDisplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDayOfWeekHeaderDisplayStyle()
		{
			this.dayOfWeekHeaderDisplayStyle = DayDisplayStyleEnum.Auto;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the DayOfWeekHeadersVisible property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetDayOfWeekHeadersVisible()
		{
			this.dayOfWeekHeadersVisible = true;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the ScrollChangeLarge property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetScrollChangeLarge()
		{
			// Only the field is reset here. The scrollbar's LargeChange keeps its old value until
			// it is set through the property or the scrollbar is initialised again.
			this.scrollChangeLarge = 5;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the VisibleWeeks property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetVisibleWeeks()
		{
			this.visibleWeeks = 5;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the WeekendDisplayStyle property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetWeekendDisplayStyle()
		{
			// Unlike the property setter, this reset does not request a recompute of the first
			// visible day.
			this.weekendDisplayStyle = WeekendDisplayStyleEnum.Compressed;
			this.mainElement.DirtyChildElements();
		}

		/// <summary>
		/// Resets the WeekNumbersVisible property to its default value.
		/// </summary>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void ResetWeekNumbersVisible()
		{
			this.weekNumbersVisible = false;
			this.mainElement.DirtyChildElements();
		}

		#endregion Reset Methods

		#region Events

		#region OnCalendarLookChanged
		/// <summary>
		/// Handles the CalendarLookChanged event of the CalendarLook object
		/// </summary>
		/// <param name="sender">CalendarLook</param>
		/// <param name="args">CalendarLookChangedEventArgs</param>
		protected override void OnCalendarLookChanged(Object sender, CalendarLookChangedEventArgs args)
		{
			this.ControlUIElement.DirtyChildElements( true );

			if ( args.PropChangeInfo.PropId is PropertyIds )
			{
				PropertyIds propId = (PropertyIds)args.PropChangeInfo.PropId;

				// Apply the ScrollBarLook property to the internal scrollbar.
				//
				if ( PropertyIds.ScrollBarLook == propId && null == args.PropChangeInfo.Trigger && null != this.scrollBar )
				{
					this.scrollBar.ScrollBarLook = this.CalendarLook.ScrollBarLook;
				}
			}
		}
		#endregion OnCalendarLookChanged

		#region OnCalendarInfoChanged
		/// <summary>
		/// Handles the property changed notification for the CalendarInfo object
		/// </summary>
		/// <param name="sender">CalendarInfo object</param>
		/// <param name="args">CalendarInfoChangedEventArgs</param>
		protected override void OnCalendarInfoChanged(Object sender, CalendarInfoChangedEventArgs args)
		{
			if (this.ControlUIElement == null)
				return;

			MonthViewSingle.MonthAreaUIElement monthAreaUIElement = (MonthViewSingle.MonthAreaUIElement)this.ControlUIElement.GetDescendant(typeof(MonthViewSingle.MonthAreaUIElement));
			if (monthAreaUIElement == null)
				return;

			PropertyIds propId = (PropertyIds)args.PropChangeInfo.PropId;

			switch (propId)
			{
				case PropertyIds.Day:
					break;

				case PropertyIds.DaysOfWeek:
				case PropertyIds.FirstDayOfWeek:
					// A change to the visible days of the week or the first day of the week moves
					// the week start. The first visible day is recomputed, and the scroll origin
					// is reset to it, so thumb dates stay consistent.
					this.recalcFirstVisibleDay = true;
					this.firstScrollDate = this.GetFirstVisibleDayAsDateTime();
					this.ControlUIElement.DirtyChildElements(true);
					break;

				case PropertyIds.SelectedDays:
					monthAreaUIElement.DirtyChildElements();
					break;

				case PropertyIds.YearsList:
				case PropertyIds.DaysOfYear:
				case PropertyIds.DaysOfMonth:
				{
					// If we get a specific day (sending out an affected day), then mark that day as dirty, if possible.
					//
					Day day = null;
					// When the change names one Day, only that day's element is redrawn. Otherwise
					// the whole month area is.
					day = (Day)args.PropChangeInfo.FindSource(typeof(Day));

					if (day != null)
					{
						MonthViewSingle.DayUIElement selItem = this.FindDayUIElement(day.Date);
						if (null != selItem)
							selItem.DirtyChildElements(true);
					}
					else
						monthAreaUIElement.DirtyChildElements(true);
				}
					break;
				case PropertyIds.ActiveDay:
				{
					// Both the previous and the new active day are redrawn so that the active
					// highlight moves. An active day off screen is scrolled into view instead.
					MonthViewSingle.DayUIElement dayUIElement = this.FindDayUIElement(this.previousActiveDay);
					if (null != dayUIElement)
						dayUIElement.DirtyChildElements();

					dayUIElement = this.FindDayUIElement(this.CalendarInfo.ActiveDay.Date);
					if (null != dayUIElement)
						dayUIElement.DirtyChildElements();
					else
					{
						// If the active day is no where on the screen then scroll it into view.
						//
						this.ScrollDayIntoView(this.CalendarInfo.ActiveDay.Date);
					}

                    // The new active date is recorded so the next ActiveDay change can clear its
                    // highlight.
                    this.previousActiveDay = this.CalendarInfo.ActiveDay.Date;
				}
					break;
				case PropertyIds.SelectedAppointments:
				case PropertyIds.SelectedHolidays:
				case PropertyIds.SelectedNotes:
				{
					this.ControlUIElement.DirtyChildElements(true);
				}
					break;
				case PropertyIds.SelectTypeDay:
					// A change of selection type replaces the selection strategy used by keyboard
					// and mouse selection.
					this.ResetSelectionStrategyDay();
					break;
				case PropertyIds.SelectTypeActivity:
					this.ResetSelectionStrategyActivity();
					break;

				// Each of these just marks the control dirty.
				//
				case PropertyIds.Appearances:
				case PropertyIds.MaxSelectedDays:
				case PropertyIds.MonthsOfYear:
				case PropertyIds.WeeksOfYear:
				case PropertyIds.Appointments:
				case PropertyIds.Holidays:
				case PropertyIds.Notes:
				default:
					this.ControlUIElement.DirtyChildElements();
					break;
			}
		}
		#endregion OnCalendarInfoChanged

		#region OnScrollValueChanged
		/// <summary>
		/// When the scroll bar value changes, update the tooltip with the updated date range
		/// </summary>
		/// <param name="sender">The scrollbar object</param>
		/// <param name="args">EventArgs object</param>
		protected override void OnScrollValueChanged(object sender, System.EventArgs args)
		{
			// If the scroll event is cancelled then just leave
			//
			if (this.scrollActionCanceled)
			{
				// A cancelled scroll puts the thumb back and consumes the flag, so the next change
				// is processed normally.
				this.scrollBar.Value = this.lastScrollValue;
				this.scrollActionCanceled = false;
				return;
			}

			//Calculate if weeks have been scrolled
			DateTime scrolledDate = this.firstScrollDate;

			// The tooltip date uses the same thumb-to-date mapping as SetThumbPositionFromDate:
			// value 57 with middle 54 means firstScrollDate plus 21 days.
			int middleThumb = (this.scrollBar.Maximum - this.scrollBar.Minimum)/2;
			int change = Math.Abs(this.scrollBar.Value - middleThumb);

			if (this.scrollBar.Value > middleThumb)
				scrolledDate = scrolledDate.AddDays(change * 7);	
			else if (this.scrollBar.Value < middleThumb)
				scrolledDate = scrolledDate.Subtract ( TimeSpan.FromDays(change * 7) );

			// Set tooltip text
			try
			{
				this.scrollTip.ToolTipText = scrolledDate.ToString("d");
			}
			catch
			{
				this.scrollTip.ToolTipText = scrolledDate.ToString();
			}
		}
		#endregion OnScrollValueChanged

		#region OnInternalScroll
		/// <summary>
		/// Event handler for scroll events. Gets called only when scrollbar is displayed and user has scrolled or thumb has been changed.
		/// </summary>
		/// <param name="sender">The object that fired the event</param>
		/// <param name="args">The ScrollEventArgs instance containing the event data</param>
		protected override void OnInternalScroll(object sender, ScrollEventArgs args)
		{
			// Every movement type raises BeforeScroll first. EndScroll does not, because it only
			// ends a gesture.
			switch (args.Type)
			{
				case ScrollEventType.First:
				case ScrollEventType.SmallIncrement:
				case ScrollEventType.SmallDecrement:
				case ScrollEventType.LargeIncrement:
				case ScrollEventType.LargeDecrement:
				case ScrollEventType.ThumbPosition:
				case ScrollEventType.ThumbTrack:
				case ScrollEventType.Last:
					BeforeScrollEventArgs beforeScrollEventArgs = new BeforeScrollEventArgs(this, args.Type);
					OnBeforeScroll(beforeScrollEventArgs);

					if (beforeScrollEventArgs.Cancel)
					{
						// The flag set on cancel is read below to skip AfterScroll and to restore
						// the scrollbar value through args.NewValue.
						this.scrollActionCanceled = true;
						return;
					}
					else
					{
						this.scrollActionCanceled = false;
					}
					break;
			}


			int newValue = 0;
			bool backward = false;

			switch (args.Type)
			{
				case ScrollEventType.First:
					// For First and Last this value is overwritten below from the thumb dates. The
					// assignment here only sets the direction.
					newValue = this.scrollBar.Value - this.scrollBar.Minimum;
					backward = true;
					break;

				case ScrollEventType.Last:
					newValue = this.scrollBar.Maximum - this.scrollBar.Value;
					backward = false;
					break;

				case ScrollEventType.SmallIncrement:
					newValue = this.ScrollChangeSmall;
					backward = false;
					break;
				
				case ScrollEventType.SmallDecrement:
					newValue = this.ScrollChangeSmall;
					backward = true;
					break;
				
				case ScrollEventType.LargeIncrement:
					newValue = this.ScrollChangeLarge;
					backward = false;
					break;
				
				case ScrollEventType.LargeDecrement:
					newValue = this.ScrollChangeLarge;
					backward = true;
					break;

				case ScrollEventType.ThumbPosition:
					// Use thumb date to calculate real date
				{
					DateTime scrolledDate = this.firstScrollDate;

					int middleThumb = (this.scrollBar.Maximum - this.scrollBar.Minimum)/2;
					int change = Math.Abs(this.scrollBar.Value - middleThumb);

					if (this.scrollBar.Value > middleThumb)
						scrolledDate = scrolledDate.AddDays(change * 7);	
					else if (this.scrollBar.Value < middleThumb)
						scrolledDate = scrolledDate.Subtract(TimeSpan.FromDays(change * 7));

					// An in-range thumb date becomes the first visible day directly, without
					// aligning it to the week start. It keeps the weekday of firstScrollDate,
					// because the mapping moves in whole weeks.
					if (scrolledDate >= this.CalendarInfo.MinDate && scrolledDate <= this.CalendarInfo.MaxDate)
					{
						this.InternalSetFirstVisibleDay(scrolledDate);
						this.recalcFirstVisibleDay = false;
						this.ControlUIElement.DirtyChildElements(true);
					}
					else
					{

						// An out-of-range thumb snaps to the week holding MaxDate or MinDate. The
						// thumb is then repositioned from that date and reported back through
						// args.NewValue, so the scrollbar does not stay beyond the range.
						DateTime setDate = DateTime.Today;
						if ( scrolledDate > this.CalendarInfo.MaxDate )
							setDate = this.GetFirstVisibleDateInWeekFromDate(this.CalendarInfo.MaxDate);
						if ( scrolledDate < this.CalendarInfo.MinDate )
							setDate = this.GetFirstVisibleDateInWeekFromDate(this.CalendarInfo.MinDate);

						this.InternalSetFirstVisibleDay(setDate);
						this.SetThumbPositionFromDate(setDate);

						args.NewValue = this.scrollBar.Value;
						this.mainElement.DirtyChildElements();						
					}
				}
					break;
				case ScrollEventType.ThumbTrack:
				{
					// Calculate thumb date
					DateTime scrolledDate = this.firstScrollDate;

					int middleThumb = (this.scrollBar.Maximum - this.scrollBar.Minimum)/2;
					int change = Math.Abs(this.scrollBar.Value - middleThumb);

					if (this.scrollBar.Value > middleThumb)
						scrolledDate = scrolledDate.AddDays(change * 7);	
					else if (this.scrollBar.Value < middleThumb)
						scrolledDate = scrolledDate.Subtract(TimeSpan.FromDays(change * 7));

					this.scrollTip.ToolTipText = scrolledDate.ToString("d");

					// The scroll tip is shifted 100 pixels left of the cursor when there is room,
					// so it does not sit under the pointer.
					Point cursorPos = Cursor.Position;
					if (cursorPos.X > 100)
						cursorPos.X = cursorPos.X - 100;
						
					this.scrollTip.BackColor = SystemColors.Info;

					// Thumb dates outside MinDate/MaxDate are shown grayed. ThumbPosition clamps
					// them when the drag is released.
					if ( scrolledDate < this.CalendarInfo.MinDate || scrolledDate > this.CalendarInfo.MaxDate)
						this.scrollTip.ForeColor = SystemColors.GrayText;
					else
						this.scrollTip.ForeColor = SystemColors.InfoText;
						
					// Only show the tool tip when dragging the thumb.
					//
					if ( !this.isDraggingScrollThumb )
						this.scrollTip.Show(cursorPos);
					this.isDraggingScrollThumb = true;
				}
					break;
				case ScrollEventType.EndScroll:
					if ( this.isDraggingScrollThumb )
					{
						// Remove tooltip
						this.scrollTip.Hide();
						this.isDraggingScrollThumb = false;
					}
					break;
			}

			// For 'first' and 'last' events scroll to the earliest or latest thumb date.
			//
			switch (args.Type)
			{
				case ScrollEventType.First:
				case ScrollEventType.Last:
				{
					DateTime origFirstVisibleDate = this.GetFirstVisibleDayAsDateTime();
					DateTime newFirstVisibleDate = new DateTime();
					TimeSpan timeSpan = new TimeSpan();

					if (args.Type == ScrollEventType.First)
					{
						backward = true;
						// First goes to the earliest thumb date, clamped to MinDate and aligned to
						// its week. The week count is the distance back from the current first
						// visible day.
						newFirstVisibleDate = this.GetEarliestThumbDate();
						if (newFirstVisibleDate < this.CalendarInfo.MinDate)
							newFirstVisibleDate = this.CalendarInfo.MinDate;
						newFirstVisibleDate = this.GetFirstVisibleDateInWeekFromDate(newFirstVisibleDate);

						timeSpan = origFirstVisibleDate.Subtract(newFirstVisibleDate);
					}
					
					if (args.Type == ScrollEventType.Last)
					{
						backward = false;
						newFirstVisibleDate = this.GetLatestThumbDate();
						if (newFirstVisibleDate > this.CalendarInfo.MaxDate)
							newFirstVisibleDate = this.CalendarInfo.MaxDate;
						newFirstVisibleDate = this.GetFirstVisibleDateInWeekFromDate(newFirstVisibleDate);

						timeSpan = newFirstVisibleDate.Subtract(origFirstVisibleDate);
					}

					// The week count truncates. For example, a distance of 20 days scrolls 2
					// weeks.
					newValue = timeSpan.Days / 7;
					// ScrollControl is called with fireEvents false because BeforeScroll was
					// already raised above and AfterScroll is raised below.
					ScrollControl(newValue, backward, args.Type, false);
				}
					break;

				case ScrollEventType.SmallIncrement:
				case ScrollEventType.SmallDecrement:
				case ScrollEventType.LargeIncrement:
				case ScrollEventType.LargeDecrement:
					ScrollControl(newValue, backward, args.Type, false);
					break;
			}


			// Fire the after scroll method
			//
			if (!this.scrollActionCanceled && args.Type != ScrollEventType.EndScroll)
			{
				AfterScrollEventArgs afterScrollEventArgs = new AfterScrollEventArgs(this, args.Type);
				OnAfterScroll(afterScrollEventArgs);
			}
			else
			{
				this.scrollActionCanceled = false;
				args.NewValue = this.scrollBar.Value;
			}
		}
		#endregion OnInternalScroll

		#endregion Events

		#region Public Methods and Properties

		#region GetGenericHeaderRect
		/// <summary>
		/// Calculates the rectangle where headers (date and day of the week) should be placed
		/// </summary>
		/// <returns>Rectangle representing the area for the headers</returns>
		protected internal override System.Drawing.Rectangle GetGenericHeaderRect()
		{
			System.Drawing.Rectangle rect = new Rectangle(0, 0, this.Width, this.GetRequiredHeaderHeight()); 
			return rect;
		}
		#endregion GetGenericHeaderRect

		#region GetRequiredHeaderHeight
		/// <summary>
		/// Calculates the height of the header in generic pixels
		/// </summary>
		/// <returns>Height of header rectangle in generic pixels</returns>
		protected internal override int GetRequiredHeaderHeight()
		{
			// Determine the largest font for the header
			//
			int dowHeight = 0;
			int iconHeight = 0;

			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = AppearancePropFlags.FontData | AppearancePropFlags.Image | AppearancePropFlags.BackColor2;

			for (int i = 0; i < 7; i++)
			{
				// All seven weekdays are measured, including hidden ones, so the header height
				// does not change when days are shown or hidden.
				DayOfWeek dayOfWeek = CalendarInfo.DaysOfWeek[DayOfWeekEnum.Sunday + (byte)i];

				this.ResolveDayOfWeekHeaderAppearance(ref dayOfWeek, ref appData, ref flags);

				// Text is measured again only when a larger font size is found, and the height
				// from the largest font wins.
				if ( appData.FontData.SizeInPoints > dowHeight )
				{
					Size size = MeasureString(dayOfWeek.LongDescriptionResolved, dayOfWeek);
					dowHeight = size.Height;
				}
				if (appData.HasPropertyBeenSet(Infragistics.Win.AppearancePropFlags.Image))
				{
					Image img = (System.Drawing.Image)appData.Image;

					if (img != null && img.Height > iconHeight)
						iconHeight = img.Height;
				}
			}

			int rowHeight = Math.Max(dowHeight, iconHeight);

			if (rowHeight > 0)
			{
				// Rows under 20 pixels get 6 pixels of padding. For example, 14 becomes 20, while
				// a height of 20 stays 20.
				if (rowHeight < 20)
					rowHeight += 6;

				return rowHeight;
			}
				// if no height could be determined, then return a default value
				//
			else
			{
				// When nothing could be measured, the height of the sample text "Wj" in the
				// control font is used, with the same padding rule.
				rowHeight = this.MeasureString( "Wj", this ).Height;
				if ( rowHeight < 20 )
					rowHeight += 6;
				return rowHeight;
			}
		}
		#endregion GetRequiredHeaderHeight

		#region GetPreWeekAreaWidth
		/// <summary>
		/// Calculate the width of the week number area
		/// </summary>
		/// <returns>Width of week number rectangle in generic pixels</returns>
		protected internal override int GetPreWeekAreaWidth()
		{
			if (!this.WeekNumbersVisible)
				return 0;

			// The cached Graphics must be released after measuring, or later callers share an
			// object still in use.
			Graphics g = DrawUtility.GetCachedGraphics( this );
			// The week number column is sized to two wide characters of the control font, which is
			// room for week numbers up to two digits.
			int width = g.MeasureString("WW", this.Font).ToSize().Width;
			DrawUtility.ReleaseCachedGraphics(g);

			return width;
		}
		#endregion GetPreWeekAreaWidth

		#region IsKeyMapped

		/// <summary>
		/// Determines if the specified key combination is an action that is appropriate for the current state
		/// </summary>
		/// <param name="keyData">A Key value that consists of a key code and modifiers.</param>
		/// <returns>True if the key combination is mapped to an action for the current state; false otherwise.</returns>
		protected internal override bool IsKeyMapped(System.Windows.Forms.Keys keyData)
		{
			return this.KeyActionMappings.IsKeyMapped( keyData, (long)CurrentState );
		}

		#endregion IsKeyMapped

		#endregion Public Methods and Properties
	}
}
