// Stand-in for the calendar combo of Infragistics.Win.UltraWinSchedule (Infragistics WinForms controls) over a
// DateTimePicker: Value is the date chosen, or DBNull when none is; TextChanged is raised whenever the date
// changes, whether picked or set in code.
using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    public class DateButton
    {
        public string Caption { get; set; }
    }
}

namespace Infragistics.Win.UltraWinSchedule
{
    public class DateButtonsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();

        public int Count => list.Count;

        public CalendarCombo.DateButton Add(CalendarCombo.DateButton button)
        {
            list.Add(button);
            return button;
        }

        public IEnumerator GetEnumerator() => list.GetEnumerator();
    }

    public class UltraCalendarCombo : DateTimePicker, ISupportInitialize
    {
        private object value;
        private bool settingValue;
        private object shownValue;

        private bool droppedDown;

        // Mono raises DropDown without calling OnDropDown, and no CloseUp: its calendar hands the focus back when it closes.
        public UltraCalendarCombo()
        {
            ShowValue();
            DropDown += (sender, e) =>
            {
                droppedDown = true;
                BeforeDropDown?.Invoke(this, new CancelEventArgs());
            };
            // An empty box's picker holds today, so Mono raises no ValueChanged when today is picked: its calendar's pick is the date.
            if (typeof(DateTimePicker).GetField("month_calendar", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)?.GetValue(this) is MonthCalendar calendar)
                calendar.DateSelected += (sender, e) =>
                {
                    if (value != null) return;
                    value = e.Start.Date;
                    ShowValue();
                };
        }

        /// <summary>
        /// Buttons added here are only stored and never shown, unlike Infragistics, which lists
        /// them as date buttons in the dropdown.
        /// </summary>
        public DateButtonsCollection DateButtons { get; } = new DateButtonsCollection();
        /// <summary>
        /// NonAutoSizeHeight, BorderStyle and ButtonStyle are stored and never read, so size and
        /// look stay those of the DateTimePicker, unlike Infragistics, where they change how the
        /// control is sized and drawn.
        /// </summary>
        public int NonAutoSizeHeight { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public string NullDateLabel { get; set; }

        public new object Value
        {
            get => value ?? DBNull.Value;
            set
            {
                this.value = value == null || value is DBNull || (value is string s && s.Length == 0)
                    ? null : (object)Convert.ToDateTime(value, CultureInfo.CurrentCulture);
                ShowValue();
            }
        }

        public event CancelEventHandler BeforeDropDown;
        public event EventHandler AfterCloseUp;

        public void BeginInit() { }

        public void EndInit() { }

        private void ShowValue()
        {
            settingValue = true;
            if (value == null)
            {
                Format = DateTimePickerFormat.Custom;
                CustomFormat = string.IsNullOrEmpty(NullDateLabel) ? " " : NullDateLabel;
            }
            else
            {
                Format = DateTimePickerFormat.Short;
                base.Value = (DateTime)value;
            }
            settingValue = false;
            OnTextChanged(EventArgs.Empty);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (Equals(value, shownValue)) return;
            shownValue = value;
            base.OnTextChanged(e);
        }

        protected override void OnValueChanged(EventArgs eventargs)
        {
            base.OnValueChanged(eventargs);
            if (settingValue) return;
            value = base.Value.Date;
            Format = DateTimePickerFormat.Short;
            OnTextChanged(EventArgs.Empty);
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (!droppedDown) return;
            droppedDown = false;
            AfterCloseUp?.Invoke(this, EventArgs.Empty);
        }
    }
}
