// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): GcNumber, the number editor. Written
// from the project's callers. Value is a Decimal?; a value set by code is kept within
// MinValue..MaxValue and the sign that ValueSign allows. While focused the editor shows the plain
// number and takes digits, one decimal point and a minus sign (when MinValue is negative), no
// more digits than Fields allow; Value follows each keystroke. Unfocused it shows the value as
// DisplayFields say (zero padding, digit grouping, decimals), or AlternateText for null and zero.
// Text gives the plain number ("" for null), so code can use it in SQL or CDec. A typed value
// outside MinValue..MaxValue stays as typed, for the Validating handlers (the framework's editors
// apply their invalid-value action there).
using System;
using System.Globalization;
using GrapeCity.Win.Editors.Fields;

namespace GrapeCity.Win.Editors
{
    public class AlternateTextItem
    {
        public string Text { get; set; } = "";
    }

    /// <summary>Texts shown instead of a null or zero value (Display*: while not focused).</summary>
    public class AlternateText
    {
        public AlternateTextItem DisplayNull { get; } = new AlternateTextItem();
        public AlternateTextItem DisplayZero { get; } = new AlternateTextItem();
        public AlternateTextItem Null { get; } = new AlternateTextItem();
        public AlternateTextItem Zero { get; } = new AlternateTextItem();
    }

    public class GcNumber : EditBase
    {
        private decimal? _value;
        private decimal _minValue = -999999999m;
        private decimal _maxValue = 999999999m;
        private ValueSignControl _valueSign;
        private bool _editing;
        private string _lastEditText = "";

        public GcNumber()
        {
            Fields = new NumberFields(null);
            DisplayFields = new NumberFields(Fields);
            ContentAlignment = System.Drawing.ContentAlignment.MiddleRight;
        }

        public NumberFields Fields { get; }
        public NumberFields DisplayFields { get; }
        public AlternateText AlternateText { get; } = new AlternateText();
        public bool HighlightText { get; set; }

        public decimal MinValue
        {
            get { return _minValue; }
            set { _minValue = value; SetValue(_value, false); }
        }

        public decimal MaxValue
        {
            get { return _maxValue; }
            set { _maxValue = value; SetValue(_value, false); }
        }

        public ValueSignControl ValueSign
        {
            get { return _valueSign; }
            set { _valueSign = value; SetValue(_value, false); }
        }

        public decimal? Value
        {
            get { return _value; }
            set { SetValue(value, false); }
        }

        /// <summary>The plain number ("" when null); while focused, the number as typed. While the shown
        /// text is being replaced it is the shown text, since Mono's text box leaves its text as it is
        /// when the new text equals Text.</summary>
        public override string Text
        {
            get { return _editing || IsSettingText ? base.Text : Plain(_value); }
            set { SetValue(Parse(value), false); }
        }

        /// <summary>Shortcut action: sets the value to zero.</summary>
        public void SetZero()
        {
            if (UserCanChange) SetValue(0m, true);
        }

        /// <summary>Shortcut action: turns the sign of the value.</summary>
        public void SwitchSign()
        {
            if (UserCanChange && _value.HasValue) SetValue(-_value.Value, true);
        }

        public override void ShortcutClear()
        {
            if (UserCanChange) SetValue(null, true);
        }

        protected override bool SelectAllOnFocus
        {
            get { return HighlightText; }
        }

        internal protected override bool SpinBy(int direction, bool byUser)
        {
            if (!Spin.AllowSpin) return false;
            decimal v = (_value ?? 0m) + direction;
            if (v > _maxValue) v = Spin.Wrap ? _minValue : _maxValue;
            else if (v < _minValue) v = Spin.Wrap ? _maxValue : _minValue;
            SetValue(v, byUser);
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

        protected override string OnUserEdit(string text)
        {
            decimal? v;
            if (!TryParseEdit(text, out v)) return _lastEditText;
            _lastEditText = text;
            _value = v.HasValue ? Sign(v.Value) : v;
            return text;
        }

        /// <summary>Whether the typed text is a number that the fields and the sign allow.</summary>
        private bool TryParseEdit(string text, out decimal? value)
        {
            value = null;
            bool negative = text.StartsWith("-");
            string body = negative ? text.Substring(1) : text;
            if (negative && (_minValue >= 0 || _valueSign == ValueSignControl.Positive)) return false;
            int dot = body.IndexOf('.');
            string intPart = dot < 0 ? body : body.Substring(0, dot);
            string decPart = dot < 0 ? "" : body.Substring(dot + 1);
            foreach (char c in intPart + decPart) if (c < '0' || c > '9') return false;
            if (intPart.Length > Fields.IntegerPart.MaxDigits) return false;
            if (dot >= 0 && (Fields.DecimalPart.MaxDigits == 0 || decPart.Length > Fields.DecimalPart.MaxDigits)) return false;
            if (intPart.Length + decPart.Length == 0) return true;
            decimal d = decimal.Parse((intPart.Length == 0 ? "0" : intPart) + (decPart.Length == 0 ? "" : "." + decPart), CultureInfo.InvariantCulture);
            value = negative ? -d : d;
            return true;
        }

        private void SetValue(decimal? value, bool byUser)
        {
            value = Normalize(value);
            bool changed = value != _value;
            _value = value;
            ShowValue();
            if (byUser && changed) MarkUserChange();
        }

        private decimal? Normalize(decimal? value)
        {
            if (!value.HasValue) return null;
            return Math.Min(_maxValue, Math.Max(_minValue, Sign(value.Value)));
        }

        private decimal Sign(decimal v)
        {
            if (_valueSign == ValueSignControl.Positive) return Math.Abs(v);
            if (_valueSign == ValueSignControl.Negative) return -Math.Abs(v);
            return v;
        }

        private void ShowValue()
        {
            string text = _editing ? Plain(_value) : Display(_value);
            _lastEditText = _editing ? text : "";
            if (base.Text != text) SetTextInternal(text);
        }

        private string Plain(decimal? value)
        {
            if (!value.HasValue) return "";
            string s = value.Value.ToString("0.############################", CultureInfo.InvariantCulture);
            int decimals = s.IndexOf('.') < 0 ? 0 : s.Length - s.IndexOf('.') - 1;
            if (decimals < Fields.DecimalPart.MinDigits)
                s += (decimals == 0 ? "." : "") + new string('0', Fields.DecimalPart.MinDigits - decimals);
            return s;
        }

        private string Display(decimal? value)
        {
            if (!value.HasValue) return AlternateText.DisplayNull.Text;
            if (value.Value == 0m && AlternateText.DisplayZero.Text.Length > 0) return AlternateText.DisplayZero.Text;
            var dec = DisplayFields.DecimalPart;
            string plain = Math.Abs(value.Value).ToString("0.############################", CultureInfo.InvariantCulture);
            int decimals = plain.IndexOf('.') < 0 ? 0 : plain.Length - plain.IndexOf('.') - 1;
            if (dec.MaxDigits > 0) decimals = Math.Min(decimals, dec.MaxDigits);
            decimals = Math.Max(decimals, dec.MinDigits);
            decimal rounded = Math.Round(Math.Abs(value.Value), decimals, MidpointRounding.AwayFromZero);
            string fixedText = rounded.ToString("F" + decimals, CultureInfo.InvariantCulture);
            int dot = fixedText.IndexOf('.');
            string intText = DisplayFields.IntegerPart.Format(dot < 0 ? fixedText : fixedText.Substring(0, dot));
            return (value.Value < 0 && rounded != 0 ? "-" : "") + intText + (dot < 0 ? "" : fixedText.Substring(dot));
        }

        private static decimal? Parse(string text)
        {
            string s = (text ?? "").Replace(",", "").Trim();
            decimal d;
            return decimal.TryParse(s, NumberStyles.Number, CultureInfo.InvariantCulture, out d) ? d : (decimal?)null;
        }
    }
}
