// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors.Fields): the field settings of the number
// and date editors. Written from the project's callers. A display setting that was never set
// follows the matching input setting, so an editor whose display fields are left alone shows its
// value as its input fields say.
using System.Text;

namespace GrapeCity.Win.Editors.Fields
{
    /// <summary>Integer part of a number editor: digits, zero padding and digit grouping.</summary>
    public class NumberIntegerPartField
    {
        private readonly NumberIntegerPartField _fallback;
        private int? _maxDigits, _minDigits;
        private char? _groupSeparator;
        private int[] _groupSizes;

        internal NumberIntegerPartField(NumberIntegerPartField fallback) { _fallback = fallback; }

        public int MaxDigits
        {
            get { return _maxDigits ?? _fallback?.MaxDigits ?? 9; }
            set { _maxDigits = value; }
        }

        public int MinDigits
        {
            get { return _minDigits ?? _fallback?.MinDigits ?? 1; }
            set { _minDigits = value; }
        }

        /// <summary>Separator between digit groups; '\0' means no grouping.</summary>
        public char GroupSeparator
        {
            get { return _groupSeparator ?? _fallback?.GroupSeparator ?? ','; }
            set { _groupSeparator = value; }
        }

        /// <summary>Sizes of the digit groups from the right, the last repeating; empty means no grouping.</summary>
        public int[] GroupSizes
        {
            get { return _groupSizes ?? _fallback?.GroupSizes ?? new[] { 3 }; }
            set { _groupSizes = value; }
        }

        /// <summary>The digits, padded to MinDigits and grouped.</summary>
        internal string Format(string digits)
        {
            digits = digits.PadLeft(MinDigits, '0');
            var sizes = GroupSizes;
            if (GroupSeparator == '\0' || sizes == null || sizes.Length == 0) return digits;
            var sb = new StringBuilder();
            int end = digits.Length, i = 0;
            while (end > 0)
            {
                int size = sizes[System.Math.Min(i++, sizes.Length - 1)];
                if (size <= 0 || size >= end) { sb.Insert(0, digits.Substring(0, end)); break; }
                sb.Insert(0, GroupSeparator + digits.Substring(end - size, size));
                end -= size;
            }
            return sb.ToString();
        }
    }

    /// <summary>Decimal part of a number editor: the most digits typed and the fewest shown.</summary>
    public class NumberDecimalPartField
    {
        private readonly NumberDecimalPartField _fallback;
        private int? _maxDigits, _minDigits;

        internal NumberDecimalPartField(NumberDecimalPartField fallback) { _fallback = fallback; }

        public int MaxDigits
        {
            get { return _maxDigits ?? _fallback?.MaxDigits ?? 0; }
            set { _maxDigits = value; }
        }

        public int MinDigits
        {
            get { return _minDigits ?? _fallback?.MinDigits ?? 0; }
            set { _minDigits = value; }
        }
    }

    /// <summary>Input or display fields of a number editor.</summary>
    public class NumberFields
    {
        internal NumberFields(NumberFields fallback)
        {
            IntegerPart = new NumberIntegerPartField(fallback?.IntegerPart);
            DecimalPart = new NumberDecimalPartField(fallback?.DecimalPart);
        }

        public NumberIntegerPartField IntegerPart { get; }
        public NumberDecimalPartField DecimalPart { get; }
    }

    /// <summary>Input or display fields of a date editor, given as a date pattern such as "yyyy/MM/dd".</summary>
    public class DateFields
    {
        private readonly DateFields _fallback;
        private string _pattern;

        internal DateFields(DateFields fallback, string pattern)
        {
            _fallback = fallback;
            _pattern = pattern;
        }

        internal event System.EventHandler Changed;

        public void Clear()
        {
            _pattern = "";
            Changed?.Invoke(this, System.EventArgs.Empty);
        }

        public void AddRange(string pattern)
        {
            _pattern = (_pattern ?? "") + pattern;
            Changed?.Invoke(this, System.EventArgs.Empty);
        }

        /// <summary>The pattern in .NET custom date format ("yyy" is taken as a four-digit year).</summary>
        internal string Pattern
        {
            get
            {
                string p = string.IsNullOrEmpty(_pattern) && _fallback != null ? _fallback.Pattern : _pattern ?? "";
                return System.Text.RegularExpressions.Regex.Replace(p, "(?<!y)yyy(?!y)", "yyyy");
            }
        }
    }
}
