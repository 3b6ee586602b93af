// Stand-in for ComponentOne C1Input (C1.Win.C1Input): the C1TextBox and C1DateEdit boxes, the option
// objects that the designers set (plain properties) and their enums. Written from the callers in NORMENIA.
// C1DateEdit keeps a real date in Value, shows it in Text with CustomFormat (or DisplayFormat.CustomFormat,
// else the short date), parses typed text back on leaving, and drops down a month calendar in DropDownForm.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace C1.Win.C1Input
{
    public enum FormatTypeEnum { Default = 0, CustomFormat = 1 }
    [Flags] public enum FormatInfoInheritFlags { None = 0 }
    [Flags] public enum MaskInfoInheritFlags { None = 0 }
    [Flags] public enum ParseInfoInheritFlags { None = 0 }
    [Flags] public enum PostValidationInheritFlags { None = 0 }
    [Flags] public enum PreValidationInheritFlags { None = 0 }
    [Flags] public enum DateTimeStyleFlags { None = 0 }
    [Flags] public enum RegexOptionFlags { None = 0 }
    public enum PostValidationTypeEnum { Default = 0 }
    public enum PreValidationTypeEnum { Default = 0 }
    public enum ShowLiteralsEnum { Default = 0 }
    public enum DayNameLength { Default = 0, Letter = 1 }

    public class FormatInfo
    {
        public FormatTypeEnum FormatType { get; set; }
        public string CustomFormat { get; set; } = "";
        public FormatInfoInheritFlags Inherit { get; set; }
    }

    public class ErrorInfo
    {
        public bool BeepOnError { get; set; }
        public string ErrorMessage { get; set; } = "";
        public string ErrorMessageCaption { get; set; } = "";
        public bool ShowErrorMessage { get; set; }
    }

    public class MaskInfo
    {
        public bool AutoTabWhenFilled { get; set; }
        public bool CopyWithLiterals { get; set; }
        public MaskInfoInheritFlags Inherit { get; set; }
        public char PromptChar { get; set; } = '_';
        public ShowLiteralsEnum ShowLiterals { get; set; }
        public char StoredEmptyChar { get; set; } = '_';
    }

    public class ParseInfo
    {
        public DateTimeStyleFlags DateTimeStyle { get; set; }
        public ParseInfoInheritFlags Inherit { get; set; }
    }

    public class PostValidation
    {
        public PostValidationInheritFlags Inherit { get; set; }
        public PostValidationTypeEnum Validation { get; set; }
    }

    public class PreValidation
    {
        public PreValidationInheritFlags Inherit { get; set; }
        public string ItemSeparator { get; set; } = "";
        public string PatternString { get; set; } = "";
        public RegexOptionFlags RegexOptions { get; set; }
        public PreValidationTypeEnum Validation { get; set; }
    }

    public class C1TextBox : TextBox, ISupportInitialize
    {
        public FormatInfo DisplayFormat { get; } = new FormatInfo();
        public FormatInfo EditFormat { get; } = new FormatInfo();
        public ErrorInfo ErrorInfo { get; } = new ErrorInfo();
        public MaskInfo MaskInfo { get; } = new MaskInfo();
        public ParseInfo ParseInfo { get; } = new ParseInfo();
        public PostValidation PostValidation { get; } = new PostValidation();
        public PreValidation PreValidation { get; } = new PreValidation();

        private FormatTypeEnum _formatType;
        private string _customFormat = "";
        public FormatTypeEnum FormatType { get { return _formatType; } set { _formatType = value; OnFormatChanged(); } }
        public string CustomFormat { get { return _customFormat; } set { _customFormat = value ?? ""; OnFormatChanged(); } }

        protected virtual void OnFormatChanged() { }
        public virtual void BeginInit() { }
        public virtual void EndInit() { OnFormatChanged(); }
    }

    /// <summary>The month calendar shown by C1DateEdit.DropDownForm.</summary>
    public class DropDownCalendar : MonthCalendar
    {
        public bool AutoScroll { get; set; }
        public DayNameLength DayNameLength { get; set; }
        public Font DayNamesFont { get; set; }
        public Font TitleFont { get; set; }
    }

    /// <summary>The borderless window that C1DateEdit drops down under itself.</summary>
    public class DropDownForm : Form
    {
        public DropDownForm()
        {
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            KeyPreview = true;
        }
    }

    /// <summary>The button at the right of C1DateEdit that drops the calendar down.</summary>
    internal sealed class DropButton : Button
    {
        protected override void OnPaint(PaintEventArgs e)
        {
            ControlPaint.DrawComboButton(e.Graphics, ClientRectangle, Enabled ? ButtonState.Normal : ButtonState.Inactive);
        }
    }

    public class C1DateEdit : C1TextBox
    {
        private object _value = DBNull.Value;
        private readonly DropDownCalendar _calendar = new DropDownCalendar();
        private DropDownForm _dropDownForm;
        private readonly DropButton _button = new DropButton();
        private bool _settingText;
        private int _closedAt = Environment.TickCount - 1000;

        public event EventHandler ValueChanged;
        public event EventHandler DropDownClosed;

        public C1DateEdit()
        {
            _calendar.MaxSelectionCount = 1;
            _calendar.DateSelected += (s, e) => { Value = e.Start.Date; CloseDropDown(); };
            _button.Dock = DockStyle.Right;
            _button.Width = 20;
            _button.Cursor = Cursors.Default;
            _button.TabStop = false;
            // A click on the button first deactivates an open drop-down (which closes it): that click must not reopen it.
            _button.Click += (s, e) => { if (unchecked(Environment.TickCount - _closedAt) > 300) OpenDropDown(); };
            Controls.Add(_button);
        }

        public DropDownCalendar Calendar { get { return _calendar; } }

        public int ButtonWidth { get { return _button.Width; } set { _button.Width = value; } }

        public DropDownForm DropDownForm
        {
            get
            {
                if (_dropDownForm == null)
                {
                    _dropDownForm = new DropDownForm();
                    _calendar.Location = Point.Empty;
                    _dropDownForm.Controls.Add(_calendar);
                    _dropDownForm.Deactivate += (s, e) => CloseDropDown();
                    _dropDownForm.KeyDown += (s, e) => { if (e.KeyCode == Keys.Escape) CloseDropDown(); };
                }
                return _dropDownForm;
            }
        }

        /// <summary>The date (a DateTime), or DBNull when the box is empty.</summary>
        [Bindable(true)]
        public object Value
        {
            get { return _value; }
            set
            {
                bool empty = value == null || value is DBNull || (value is string text && text.Trim().Length == 0);
                object v = empty ? (object)DBNull.Value : Convert.ToDateTime(value, CultureInfo.CurrentCulture);
                bool changed = !Equals(v, _value);
                _value = v;
                ShowValue();
                if (changed) OnValueChanged(EventArgs.Empty);
            }
        }

        protected virtual void OnValueChanged(EventArgs e) { ValueChanged?.Invoke(this, e); }
        protected virtual void OnDropDownClosed(EventArgs e) { DropDownClosed?.Invoke(this, e); }

        public void OpenDropDown()
        {
            var form = DropDownForm;
            if (form.Visible) return;
            if (_value is DateTime d)
            {
                DateTime shown = d < _calendar.MinDate ? _calendar.MinDate : d > _calendar.MaxDate ? _calendar.MaxDate : d;
                _calendar.SetDate(shown);
            }
            form.ClientSize = _calendar.Size;
            Point p = PointToScreen(new Point(0, Height));
            Rectangle screen = Screen.FromControl(this).WorkingArea;
            if (p.Y + form.Height > screen.Bottom) p.Y = PointToScreen(Point.Empty).Y - form.Height;
            if (p.X + form.Width > screen.Right) p.X = screen.Right - form.Width;
            form.Location = p;
            form.Show();
            form.Activate();
            _calendar.Focus();
        }

        public void CloseDropDown()
        {
            if (_dropDownForm == null || !_dropDownForm.Visible) return;
            _dropDownForm.Hide();
            _closedAt = Environment.TickCount;
            OnDropDownClosed(EventArgs.Empty);
        }

        private string EffectiveFormat()
        {
            if (!string.IsNullOrEmpty(DisplayFormat.CustomFormat)) return DisplayFormat.CustomFormat;
            if (!string.IsNullOrEmpty(CustomFormat)) return CustomFormat;
            return "d";
        }

        private void ShowValue()
        {
            _settingText = true;
            try { base.Text = _value is DateTime d ? d.ToString(EffectiveFormat(), CultureInfo.CurrentCulture) : ""; }
            finally { _settingText = false; }
        }

        protected override void OnFormatChanged() { ShowValue(); }

        /// <summary>Typed text becomes the Value when the box is left; text that is no date puts the last value back.</summary>
        protected override void OnValidating(CancelEventArgs e)
        {
            ParseText();
            base.OnValidating(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter) ParseText();
            else if (e.KeyCode == Keys.F4 || (e.Alt && e.KeyCode == Keys.Down)) OpenDropDown();
            base.OnKeyDown(e);
        }

        protected override void OnTextChanged(EventArgs e)
        {
            if (!_settingText && !Focused) ParseText();
            base.OnTextChanged(e);
        }

        private void ParseText()
        {
            string t = base.Text.Trim();
            if (t.Length == 0) { Value = DBNull.Value; return; }
            DateTime d;
            if (DateTime.TryParseExact(t, EffectiveFormat(), CultureInfo.CurrentCulture, DateTimeStyles.None, out d)
                || DateTime.TryParse(t, CultureInfo.CurrentCulture, DateTimeStyles.None, out d))
                Value = d;
            else ShowValue();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _dropDownForm != null) { _dropDownForm.Dispose(); _dropDownForm = null; }
            base.Dispose(disposing);
        }
    }
}
