// Stand-in for Infragistics.Win.UltraWinEditors (Infragistics WinForms controls) over plain Windows Forms: the text editor
// is a TextBox, the numeric and currency editors a TextBox that holds a number, the date editor a DateTimePicker that can
// also be empty, and the check editor a CheckBox.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public enum NumericType { Integer = 0, Double = 1 }

    public delegate void ValidationErrorEventHandler(object sender, ValidationErrorEventArgs e);

    public class ValidationErrorEventArgs : EventArgs
    {
        public ValidationErrorEventArgs(object lastValidValue) { LastValidValue = lastValidValue; }

        public object LastValidValue { get; }

        // True keeps the focus in the editor until it holds a valid number.
        public bool RetainFocus { get; set; } = true;
    }

    public class UltraTextEditor : TextBox, ISupportInitialize
    {
        public Appearance Appearance { get; set; } = new Appearance();

        public void BeginInit() { }

        public void EndInit() { }

        public event EventHandler ValueChanged;

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    // A text box that holds a number: Value follows each valid text typed, and the text shows Value in FormatString
    // when the editor is left.
    public abstract class NumberEditorBase : TextBox, ISupportInitialize
    {
        private object value;
        private bool settingText;

        protected NumberEditorBase() { value = Convert(0m); ShowValue(); }

        public Appearance Appearance { get; set; } = new Appearance();
        private string formatString;
        public string FormatString { get => formatString; set { formatString = value; ShowValue(); } }
        public char PromptChar { get; set; }
        public string NullText { get; set; }
        public object MaxValue { get; set; }
        public object MinValue { get; set; }

        public object Value
        {
            get => value;
            set
            {
                object old = this.value;
                this.value = value == null || value is DBNull ? Convert(0m) : Take(value);
                ShowValue();
                if (!Equals(old, this.value)) ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public event EventHandler ValueChanged;
        public event ValidationErrorEventHandler ValidationError;

        public void BeginInit() { }

        public void EndInit() { }

        // The number as the editor's type holds it.
        protected abstract object Convert(decimal number);

        // A value given in code, as the editor holds it.
        protected virtual object Take(object given) => Convert(System.Convert.ToDecimal(given, CultureInfo.CurrentCulture));

        // Holds the value again in the editor's type, as after a change of type.
        protected void Reconvert()
        {
            value = Convert(System.Convert.ToDecimal(value, CultureInfo.CurrentCulture));
            ShowValue();
        }

        private bool TryRead(out decimal number)
        {
            string text = Text.Trim();
            if (text.Length == 0) { number = 0m; return true; }
            if (!decimal.TryParse(text, NumberStyles.Any, CultureInfo.CurrentCulture, out number)) return false;
            if (MinValue != null && number < System.Convert.ToDecimal(MinValue, CultureInfo.CurrentCulture)) return false;
            if (MaxValue != null && number > System.Convert.ToDecimal(MaxValue, CultureInfo.CurrentCulture)) return false;
            return true;
        }

        private void ShowValue()
        {
            settingText = true;
            Text = string.IsNullOrEmpty(FormatString) ? System.Convert.ToString(value, CultureInfo.CurrentCulture)
                : ((IFormattable)value).ToString(FormatString, CultureInfo.CurrentCulture);
            settingText = false;
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            if (settingText || !TryRead(out decimal number)) return;
            object read = Convert(number);
            if (Equals(read, value)) return;
            value = read;
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        // Text that is no valid number raises ValidationError; the editor keeps the focus unless RetainFocus is cleared.
        protected override void OnValidating(CancelEventArgs e)
        {
            base.OnValidating(e);
            if (TryRead(out _)) { ShowValue(); return; }
            var args = new ValidationErrorEventArgs(value);
            ValidationError?.Invoke(this, args);
            if (args.RetainFocus) e.Cancel = true;
            else if (!TryRead(out _)) ShowValue();
        }
    }

    public class UltraNumericEditor : NumberEditorBase
    {
        private NumericType numericType;

        public NumericType NumericType
        {
            get => numericType;
            set { numericType = value; Reconvert(); }
        }

        protected override object Convert(decimal number) =>
            numericType == NumericType.Double ? (object)(double)number : (int)Math.Round(number);

        // As the control does, a number given in code is held as given (a text is read as the type's number).
        protected override object Take(object given) => given is string ? base.Take(given) : given;
    }

    public class UltraCurrencyEditor : NumberEditorBase
    {
        protected override object Convert(decimal number) => number;
    }

    // Value is the date shown, or null when the editor is empty.
    public class UltraDateTimeEditor : DateTimePicker, ISupportInitialize
    {
        private object value;
        private bool settingValue;

        public UltraDateTimeEditor() { ShowValue(); }

        public Appearance Appearance { get; set; } = new Appearance();
        public bool ReadOnly { get; set; }

        public new object Value
        {
            get => value;
            set
            {
                object old = this.value;
                this.value = value == null || value is DBNull || (value is string s && s.Length == 0)
                    ? null : (object)System.Convert.ToDateTime(value, CultureInfo.CurrentCulture);
                ShowValue();
                if (!Equals(old, this.value)) ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public DateTime DateTime
        {
            get => value == null ? DateTime.Today : (DateTime)value;
            set => Value = value;
        }

        public bool IsDateValid => value != null;

        public new event EventHandler ValueChanged;

        public void SelectAll() { }

        public void BeginInit() { }

        public void EndInit() { }

        private void ShowValue()
        {
            settingValue = true;
            if (value == null)
            {
                Format = DateTimePickerFormat.Custom;
                CustomFormat = " ";
            }
            else
            {
                Format = DateTimePickerFormat.Short;
                base.Value = (DateTime)value;
            }
            settingValue = false;
        }

        protected override void OnValueChanged(EventArgs eventargs)
        {
            base.OnValueChanged(eventargs);
            if (settingValue || ReadOnly) return;
            value = base.Value;
            Format = DateTimePickerFormat.Short;
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    public class UltraCheckEditor : CheckBox
    {
        public Appearance Appearance { get; set; } = new Appearance();
    }
}
