// Stand-in for Infragistics.Win.UltraWinGrid.UltraCombo and UltraDropDown (Infragistics WinForms grid): a list of bound rows
// to pick one from. DisplayMember names the column whose text shows (the ValueMember's where it is empty), ValueMember the
// column whose value is the value.
// The combo is a text box with a button that drops the rows down; the drop-down serves as a grid column's list of values.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinGrid
{
    public abstract class UltraDropDownBase : UltraGridBase, IValueList
    {
        private string displayMember = string.Empty;
        private string valueMember = string.Empty;
        private UltraGridRow selectedRow;

        public event RowSelectedEventHandler RowSelected;
        public event CancelEventHandler BeforeDropDown;

        // The width of the list: -1 fits the columns, 0 takes the control's width.
        public int DropDownWidth { get; set; }

        public string DisplayMember
        {
            get => displayMember;
            set
            {
                displayMember = value ?? string.Empty;
                OnMembersChanged();
            }
        }

        public string ValueMember
        {
            get => valueMember;
            set
            {
                valueMember = value ?? string.Empty;
                OnMembersChanged();
            }
        }

        public UltraGridRow SelectedRow
        {
            get => selectedRow;
            set => SelectRowCore(value);
        }

        internal override bool ListOnly => true;

        internal virtual void OnMembersChanged() { }

        internal virtual void OnSelectedRowChanged() { }

        internal void SelectRowCore(UltraGridRow row)
        {
            if (row == selectedRow) return;
            selectedRow = row;
            if (row != null) ActiveRow = row;
            OnSelectedRowChanged();
            RowSelected?.Invoke(this, new RowSelectedEventArgs(row));
        }

        internal override void AfterBind() => selectedRow = null;

        internal bool FireBeforeDropDown()
        {
            var e = new CancelEventArgs();
            BeforeDropDown?.Invoke(this, e);
            return !e.Cancel;
        }

        private UltraGridColumn MemberColumn(string key)
        {
            ColumnsCollection cols = DisplayLayout.Bands[0].Columns;
            if (key.Length > 0 && cols.Exists(key)) return cols[key];
            return cols.Count > 0 ? cols[0] : null;
        }

        internal string RowText(UltraGridRow row)
        {
            UltraGridColumn c = MemberColumn(displayMember.Length > 0 ? displayMember : valueMember);
            return row == null || c == null ? string.Empty : FormatValue(row.Cells[c]);
        }

        internal object RowValue(UltraGridRow row)
        {
            UltraGridColumn c = MemberColumn(valueMember.Length > 0 ? valueMember : displayMember);
            return row == null || c == null ? null : row.Cells[c].Value;
        }

        internal UltraGridRow FindByText(string text)
            => Rows.Cast<UltraGridRow>().FirstOrDefault(r => string.Equals(RowText(r), text, StringComparison.CurrentCultureIgnoreCase));

        internal UltraGridRow FindByValue(object value)
        {
            if (value == null || value == DBNull.Value) return null;
            return Rows.Cast<UltraGridRow>().FirstOrDefault(r =>
            {
                object v = RowValue(r);
                return v != null && v != DBNull.Value && FilterCondition.Compare(v, value) == 0;
            });
        }

        public object GetValue(string text, ref int index)
        {
            UltraGridRow r = FindByText(text);
            index = r?.Index ?? -1;
            return RowValue(r);
        }

        public string GetText(object dataValue, ref int index)
        {
            UltraGridRow r = FindByValue(dataValue);
            index = r?.Index ?? -1;
            return r == null ? null : RowText(r);
        }

        // The texts offered in a list: the rows that are not filtered out, in their order.
        internal List<string> ItemTexts() => Rows.Cast<UltraGridRow>().Where(r => r.IsShown).Select(RowText).ToList();

        internal void SelectByText(string text)
        {
            UltraGridRow r = FindByText(text) ?? FindByValue(text);
            if (r != null) SelectRowCore(r);
        }
    }

    public class UltraDropDown : UltraDropDownBase
    {
        public event DropDownEventHandler AfterCloseUp;

        // The grid columns that take their values from this drop-down.
        internal readonly List<UltraGridColumn> Users = new List<UltraGridColumn>();

        // A grid cell opens this list: BeforeDropDown, and the row of the cell's value becomes the selected one, with
        // RowSelected (a row picked again after the list was filled anew is then the row of the list's new item).
        internal void OpenedFor(UltraGridCell cell)
        {
            FireBeforeDropDown();
            UltraGridRow r = FindByValue(cell.Value);
            if (r != null) SelectRowCore(r);
        }

        internal void ClosedFor(UltraGridCell cell) => AfterCloseUp?.Invoke(this, new DropDownEventArgs());

        internal override void OnMembersChanged()
        {
            foreach (UltraGridColumn c in Users.ToList()) c.Band.Grid?.View.Invalidate();
        }
    }

    public class UltraCombo : UltraDropDownBase
    {
        private readonly TextBox edit = new TextBox { Dock = DockStyle.Fill };
        private readonly Button button = new Button { Dock = DockStyle.Right, Width = 18, Text = "▾", TabStop = false, FlatStyle = FlatStyle.Flat };
        private readonly ToolStripDropDown popup = new ToolStripDropDown { Padding = Padding.Empty, AutoSize = false };
        private UltraComboStyle dropDownStyle;
        private bool settingText, textFromCode;

        public event EventHandler AfterCloseUp;
        public event EventHandler AfterDropDown;
        public event EventHandler ValueChanged;

        public UltraCombo()
        {
            // The text box takes the keys: Tab passes over the combo itself to its box, and focus given to the combo goes on to the box.
            SetStyle(ControlStyles.Selectable, false);
            Controls.Add(edit);
            Controls.Add(button);
            Height = edit.PreferredHeight;
            button.Click += (s, e) => ToggleDropdown();
            // As the control does, the row the text names is selected before TextChanged (raised once, for the text a match completes).
            edit.TextChanged += (s, e) =>
            {
                string text = edit.Text;
                if (!settingText)
                {
                    if (!textFromCode) focusedSinceValidation = true;
                    MatchTypedText();
                }
                if (edit.Text == text) OnTextChanged(e);
            };
            edit.KeyDown += (s, e) =>
            {
                OnKeyDown(e);
                if (!e.Handled) HandleEditKey(e);
            };
            edit.KeyPress += (s, e) =>
            {
                OnKeyPress(e);
                if (!e.Handled && dropDownStyle == UltraComboStyle.DropDownList && !char.IsControl(e.KeyChar))
                {
                    e.Handled = true;
                    SelectByKey(e.KeyChar);
                }
            };
            edit.KeyUp += (s, e) => OnKeyUp(e);
            edit.GotFocus += (s, e) => Entered();
            edit.Click += (s, e) =>
            {
                OnClick(e);
                if (dropDownStyle == UltraComboStyle.DropDownList) ToggleDropdown();
            };
            View.CellMouseClick += (s, e) =>
            {
                if (e.RowIndex < 0) return;
                SelectRowCore(ShownRow(e.RowIndex));
                popup.Close();
            };
            View.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter && ActiveRow != null) SelectRowCore(ActiveRow);
                if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.Escape)
                {
                    e.Handled = true;
                    popup.Close();
                }
            };
            // While the list is open Mono gives its keys to the list alone (no characters): a typed letter or digit selects its
            // row, and Tab closes the list and goes on to the next control, as from the box.
            popup.PreviewKeyDown += (s, e) =>
            {
                Keys k = e.KeyCode;
                if (k >= Keys.NumPad0 && k <= Keys.NumPad9) SelectByKey((char)('0' + (k - Keys.NumPad0)));
                else if (k >= Keys.D0 && k <= Keys.Z && !e.Control && !e.Alt) SelectByKey((char)k);
                else if (k == Keys.Tab) BeginInvoke(new Action(() =>
                {
                    popup.Close();
                    FindForm()?.SelectNextControl(edit, !e.Shift, true, true, true);
                }));
            };
            popup.Closed += (s, e) =>
            {
                // Mono's Close, unlike Escape, leaves the keyboard captured by the list: the keys would go nowhere.
                typeof(ToolStrip).GetProperty("KeyboardActive", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)?.SetValue(popup, false);
                edit.Focus();
                AfterCloseUp?.Invoke(this, EventArgs.Empty);
            };
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) popup.Dispose();
            base.Dispose(disposing);
        }

        // As the control does, the combo keeps the height of its text, whatever height its anchors give it.
        protected override void SetBoundsCore(int x, int y, int width, int height, BoundsSpecified specified)
            => base.SetBoundsCore(x, y, width, edit.PreferredHeight, specified);

        // Validating and Validated come once each time the keyboard focus leaves the combo or its box after it was entered
        // or typed in, as on Windows: Mono raises them again for a control the focus left earlier, for every control of a
        // form that closes, and for the focused combo itself when its form is activated or a container of it is selected
        // again (the focus staying in it).
        private bool focusedSinceValidation, leaving;

        protected override void OnGotFocus(EventArgs e)
        {
            Entered();
            base.OnGotFocus(e);
            edit.Focus();
        }

        // When a form's window gets the focus back, Mono hands it on to the form's first control where Windows gives it back
        // to the control that had it: the combo is not entered that way.
        private void Entered()
        {
            if (!new StackTrace().GetFrames().Any(f => f.GetMethod().DeclaringType == typeof(Form) && f.GetMethod().Name == "WmSetFocus")) focusedSinceValidation = true;
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            leaving = focusedSinceValidation && !FocusStays();
            if (leaving) base.OnValidating(e);
        }

        protected override void OnValidated(EventArgs e)
        {
            if (!leaving) return;
            leaving = focusedSinceValidation = false;
            base.OnValidated(e);
        }

        // A box that refuses what was typed, shown as the combo is left, ends its modal loop under Mono by clearing the
        // application context of the modal dialog behind (Application.RunLoop clears it for the last form it enabled again),
        // after which Mono brings that dialog back over each window activated, as if it were one of the windows the dialog
        // disabled: the window the combo is on could no longer keep the keyboard. The dialogs keep their context.
        // Once the box is gone Mono activates the topmost modal dialog (XplatUIX11.SetModal) and, the focus having fallen
        // back on the window the dialog disabled, that dialog again; the window that was active is activated when it is.
        protected override void OnLeave(EventArgs e)
        {
            FieldInfo context = typeof(Form).GetField("context", BindingFlags.NonPublic | BindingFlags.Instance);
            var modal = Application.OpenForms.Cast<Form>().Where(f => f.Modal && context != null).ToDictionary(f => f, f => context.GetValue(f));
            Form active = Form.ActiveForm;
            base.OnLeave(e);
            foreach (KeyValuePair<Form, object> m in modal)
                if (context.GetValue(m.Key) == null) context.SetValue(m.Key, m.Value);
            if (active != null && Form.ActiveForm != active)
                foreach (Form m in modal.Keys) { EventHandler back = null; back = (o, a) => { m.Activated -= back; active.Activate(); }; m.Activated += back; }
        }

        // The active controls followed down from the form end in the combo or its box: the focus does not leave it.
        private bool FocusStays()
        {
            Control c = FindForm();
            while (c is ContainerControl cc && cc.ActiveControl != null) c = cc.ActiveControl;
            return c == this || Contains(c);
        }

        protected override void PlaceView()
        {
            var host = new ToolStripControlHost(View) { AutoSize = false, Margin = Padding.Empty, Padding = Padding.Empty, ControlAlign = ContentAlignment.TopLeft };
            popup.Items.Add(host);
        }

        public bool AutoEdit { get; set; } = true;
        public Appearance Appearance { get; set; } = new Appearance();
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

        public UltraComboStyle DropDownStyle
        {
            get => dropDownStyle;
            set
            {
                dropDownStyle = value;
                edit.ReadOnly = value == UltraComboStyle.DropDownList;
                edit.BackColor = SystemColors.Window;
            }
        }

        public override string Text
        {
            get => edit.Text;
            set
            {
                textFromCode = true;
                try { edit.Text = value ?? string.Empty; }
                finally { textFromCode = false; }
                MatchTypedText();
            }
        }

        public override void ResetText() => Text = string.Empty;

        // The selected row's ValueMember value; with no row selected, the typed text of a DropDown combo.
        public object Value
        {
            get
            {
                if (SelectedRow != null) return RowValue(SelectedRow);
                return dropDownStyle == UltraComboStyle.DropDown && edit.Text.Length > 0 ? edit.Text : null;
            }
            set
            {
                UltraGridRow r = FindByValue(value);
                if (r != null) SelectRowCore(r);
                else
                {
                    SelectRowCore(null);
                    SetText(dropDownStyle == UltraComboStyle.DropDown && value != null && value != DBNull.Value ? value.ToString() : string.Empty);
                }
            }
        }

        public void ToggleDropdown()
        {
            if (popup.Visible) popup.Close();
            else DropDown();
        }

        private void DropDown()
        {
            if (!Enabled || !FireBeforeDropDown()) return;
            ShowRows();
            int columns = View.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).Sum(c => c.Width) + SystemInformation.VerticalScrollBarWidth + 4;
            int width = DropDownWidth > 0 ? DropDownWidth : DropDownWidth < 0 ? Math.Max(columns, Width) : Width;
            int height = View.ColumnHeadersHeight + Math.Max(1, Math.Min(ShownCount, 10)) * View.RowTemplate.Height + 4;
            View.Size = new Size(width, height);
            popup.Size = new Size(width, height);
            if (SelectedRow != null) ActiveRow = SelectedRow;
            popup.Show(this, new Point(0, Height));
            View.Focus();
            AfterDropDown?.Invoke(this, EventArgs.Empty);
        }

        private void SelectByKey(char key)
        {
            UltraGridRow r = Rows.Cast<UltraGridRow>().FirstOrDefault(x => x.IsShown && RowText(x).StartsWith(key.ToString(), StringComparison.CurrentCultureIgnoreCase));
            if (r != null) SelectRowCore(r);
        }

        private void HandleEditKey(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F4 || (e.Alt && e.KeyCode == Keys.Down))
            {
                ToggleDropdown();
                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Down || e.KeyCode == Keys.Up)
            {
                List<UltraGridRow> shownRows = Rows.Cast<UltraGridRow>().Where(r => r.IsShown).ToList();
                int i = SelectedRow == null ? -1 : shownRows.IndexOf(SelectedRow);
                i = Math.Max(0, Math.Min(shownRows.Count - 1, i + (e.KeyCode == Keys.Down ? 1 : -1)));
                if (shownRows.Count > 0) SelectRowCore(shownRows[i]);
                e.Handled = true;
            }
        }

        private void SetText(string text)
        {
            settingText = true;
            try { edit.Text = text ?? string.Empty; }
            finally { settingText = false; }
        }

        // Typed text that names a row selects it (AutoEdit completes a row's text from its start); other text selects none.
        private void MatchTypedText()
        {
            string text = edit.Text;
            UltraGridRow r = text.Length == 0 ? null : FindByText(text);
            if (r == null && AutoEdit && text.Length > 0 && dropDownStyle != UltraComboStyle.DropDownList && edit.Focused)
            {
                UltraGridRow start = Rows.Cast<UltraGridRow>().FirstOrDefault(x => x.IsShown && RowText(x).StartsWith(text, StringComparison.CurrentCultureIgnoreCase));
                if (start != null && edit.SelectionStart == text.Length)
                {
                    SelectRowCore(start);
                    edit.Select(text.Length, edit.Text.Length - text.Length);
                    return;
                }
            }
            if (r != SelectedRow) SelectRowCore(r);
        }

        internal override void OnSelectedRowChanged()
        {
            if (SelectedRow != null) SetText(RowText(SelectedRow));
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        internal override void OnMembersChanged()
        {
            if (SelectedRow != null) SetText(RowText(SelectedRow));
        }

        // The rebound list's rows are new rows: the row the text names is selected anew, with RowSelected, as on the control.
        internal override void AfterBind()
        {
            base.AfterBind();
            if (edit.Text.Length > 0) SelectRowCore(FindByText(edit.Text));
        }
    }
}
