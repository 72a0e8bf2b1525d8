// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): GcDateTime, the date editor. Written
// from the project's callers. Value is a DateTime? (null when empty). Fields give the pattern of
// the text that is typed and that Text returns (for example "yyyMMdd" -> "20240105"),
// DisplayFields the pattern shown while the editor is not focused (for example
// "yyyy/MM/dd(ddd)"; the input pattern when cleared). Unless set otherwise they are yyyyMMdd and
// yyyy/MM/dd, the forms the project's code reads and shows. While focused the editor takes digits
// and the pattern's separators and sets Value as soon as the text is a whole date; typed text
// that is no date leaves Value null and stays shown (and in Text) until the value is set. Dates are
// written with the Japanese culture. The drop-down is a month calendar; Up/Down step a day, or a
// month when the pattern has no day.
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using GrapeCity.Win.Editors.Fields;

namespace GrapeCity.Win.Editors
{
    public class DropDownCalendar
    {
        public CalendarType CalendarType { get; set; } = CalendarType.MonthView;
    }

    public class GcDateTime : EditBase
    {
        private static readonly CultureInfo Japanese = new CultureInfo("ja-JP");
        private DateTime? _value;
        private string _notADate;
        private bool _editing;

        public GcDateTime()
        {
            Fields = new DateFields(null, "yyyyMMdd");
            DisplayFields = new DateFields(Fields, "yyyy/MM/dd");
            Fields.Changed += (s, e) => ShowValue();
            DisplayFields.Changed += (s, e) => ShowValue();
        }

        public DateFields Fields { get; }
        public DateFields DisplayFields { get; }
        public DropDownCalendar DropDownCalendar { get; } = new DropDownCalendar();
        public HighlightText HighlightText { get; set; }
        public char PromptChar { get; set; } = '_';

        public DateTime? Value
        {
            get { return _value; }
            set { SetValue(value, false); }
        }

        /// <summary>The value as the number yyyyMMddHHmmss (null when empty).</summary>
        public long? Number
        {
            get { return _value.HasValue ? long.Parse(_value.Value.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)) : (long?)null; }
        }

        /// <summary>The value in the input pattern ("" when empty); while focused, the text as typed.</summary>
        public override string Text
        {
            get { return _editing || IsSettingText ? base.Text : _notADate ?? Format(_value, Fields.Pattern); }
            set { SetValue(Parse(value, true), false); }
        }

        public override void ShortcutClear()
        {
            if (UserCanChange) SetValue(null, true);
        }

        protected override bool SelectAllOnFocus
        {
            get { return HighlightText == HighlightText.All; }
        }

        internal protected override bool SpinBy(int direction, bool byUser)
        {
            if (!Spin.AllowSpin) return false;
            DateTime d = _value ?? DateTime.Today;
            SetValue(Fields.Pattern.Contains("d") ? d.AddDays(direction) : d.AddMonths(direction), byUser);
            if (_editing) SelectionStart = base.Text.Length;
            return true;
        }

        protected override void OnGotFocus(EventArgs e)
        {
            _editing = true;
            ShowValue();
            base.OnGotFocus(e);
        }

        protected override void OnLostFocus(EventArgs e)
        {
            _editing = false;
            ShowValue();
            base.OnLostFocus(e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            char c = e.KeyChar;
            bool separator = Fields.Pattern.IndexOf(c) >= 0 && "yMdHhmsfFgtzK".IndexOf(c) < 0;
            if (!e.Handled && !char.IsControl(c) && !(c >= '0' && c <= '9') && !separator) e.Handled = true;
        }

        protected override string OnUserEdit(string text)
        {
            _value = Parse(text, false);
            _notADate = _value == null && text.Trim().Length > 0 ? text : null;
            return text;
        }

        protected override Control CreateDropDown()
        {
            if (!UserCanChange) return null;
            var cal = new PopupCalendar { MaxSelectionCount = 1 };
            if (_value.HasValue) cal.SetDate(_value.Value);
            cal.DateSelected += (s, e) =>
            {
                SetValue(e.Start.Date, true);
                DroppedDown = false;
            };
            return cal;
        }

        protected override void OnDropDownKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode != Keys.Enter) return;
            DroppedDown = false;
            e.Handled = true;
        }

        private void SetValue(DateTime? value, bool byUser)
        {
            bool changed = value != _value;
            _value = value;
            _notADate = null;
            ShowValue();
            if (byUser && changed) MarkUserChange();
        }

        private void ShowValue()
        {
            string text = _notADate ?? Format(_value, _editing ? Fields.Pattern : DisplayFields.Pattern);
            if (base.Text != text) SetTextInternal(text);
        }

        private static string Format(DateTime? value, string pattern)
        {
            return value.HasValue ? value.Value.ToString(pattern, Japanese) : "";
        }

        /// <summary>A date in the input pattern or the pattern without its separators; when lenient,
        /// also yyyyMMdd, yyyyMM or any usual form.</summary>
        private DateTime? Parse(string text, bool lenient)
        {
            text = (text ?? "").Trim();
            if (text.Length == 0) return null;
            string pattern = Fields.Pattern;
            string digitsOnly = System.Text.RegularExpressions.Regex.Replace(pattern, "[^yMdHhms]", "");
            DateTime d;
            var patterns = lenient ? new[] { pattern, digitsOnly, "yyyyMMdd", "yyyyMM" } : new[] { pattern, digitsOnly };
            foreach (string p in patterns)
            {
                if (p.Length > 0 && DateTime.TryParseExact(text, p, Japanese, DateTimeStyles.None, out d)) return d;
            }
            return lenient && DateTime.TryParse(text, Japanese, DateTimeStyles.None, out d) ? d : (DateTime?)null;
        }

        /// <summary>The calendar of the drop-down; it takes no focus, so the editor keeps it. Its font
        /// is set to 8 points: Mono leaves the day grid empty at the default 8.25.</summary>
        private sealed class PopupCalendar : MonthCalendar
        {
            public PopupCalendar()
            {
                SetStyle(ControlStyles.Selectable, false);
                TabStop = false;
                Font = new Font(FontFamily.GenericSansSerif, 8f);
            }
        }
    }
}
