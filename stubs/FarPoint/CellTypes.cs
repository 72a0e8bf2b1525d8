// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): cell types. Each one turns a
// cell's value into the text shown, parses typed text back into a value, draws the cell and says
// how it is edited (text box, check box toggle).
using System;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace FarPoint.Win.Spread.CellType
{
    /// <summary>What a cell type is to a style: CellType.</summary>
    public interface ICellType { }

    /// <summary>What draws a cell: a style's Renderer.</summary>
    public interface IRenderer { }

    /// <summary>How a cell of this type is edited.</summary>
    internal enum EditKind { Text, Toggle }

    /// <summary>The behaviour shared by all cell types.</summary>
    public abstract class BaseCellType : ICellType, IRenderer
    {
        internal virtual EditKind Kind => EditKind.Text;

        /// <summary>Text shown for a value.</summary>
        internal virtual string Format(object value, IFormatProvider info, string format)
        {
            if (value == null || value is DBNull) return "";
            if (!string.IsNullOrEmpty(format) && value is IFormattable f) return f.ToString(format, info ?? CultureInfo.CurrentCulture);
            if (value is bool b) return b ? "True" : "False";
            return Convert.ToString(value, CultureInfo.CurrentCulture);
        }

        /// <summary>Text put in the editor when editing starts.</summary>
        internal virtual string EditText(object value, IFormatProvider info, string format) => Format(value, info, format);

        /// <summary>The value for a text typed or set as Text; null for an empty text.</summary>
        internal virtual object Parse(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            return text;
        }

        /// <summary>Where text goes when the cell's alignment is General.</summary>
        internal virtual CellHorizontalAlignment GeneralAlignment(object value)
            => value is DateTime || (value != null && !(value is string) && !(value is bool) && IsNumber(value))
                ? CellHorizontalAlignment.Right : CellHorizontalAlignment.Left;

        internal virtual bool IsMultiline => false;
        internal virtual int EditMaxLength => 0;
        internal virtual Color TextColor(object value, Color fore) => fore;

        internal virtual void Paint(Graphics g, Rectangle r, object value, string text, Color fore, Font font,
            CellHorizontalAlignment h, CellVerticalAlignment v)
        {
            if (string.IsNullOrEmpty(text)) return;
            if (h == CellHorizontalAlignment.General) h = GeneralAlignment(value);
            var flags = TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis;
            flags |= h == CellHorizontalAlignment.Right ? TextFormatFlags.Right
                : h == CellHorizontalAlignment.Center ? TextFormatFlags.HorizontalCenter : TextFormatFlags.Left;
            if (IsMultiline || text.IndexOf('\n') >= 0)
                flags |= TextFormatFlags.WordBreak | (v == CellVerticalAlignment.Center ? TextFormatFlags.VerticalCenter
                    : v == CellVerticalAlignment.Top ? TextFormatFlags.Top : TextFormatFlags.Bottom);
            else
                flags |= TextFormatFlags.SingleLine | (v == CellVerticalAlignment.Top ? TextFormatFlags.Top
                    : v == CellVerticalAlignment.Center ? TextFormatFlags.VerticalCenter : TextFormatFlags.Bottom);
            var inner = Rectangle.Inflate(r, -2, -1);
            TextRenderer.DrawText(g, text, font, inner, TextColor(value, fore), flags);
        }

        internal static bool IsNumber(object v)
            => v is byte || v is short || v is int || v is long || v is float || v is double || v is decimal
               || v is sbyte || v is ushort || v is uint || v is ulong;
    }

    /// <summary>The cell type of a cell that has none: values show as they are, formatted by the cell's ParseFormatString; text stays text.</summary>
    internal sealed class GeneralCellType : BaseCellType { }

    public class TextCellType : BaseCellType
    {
        public bool Multiline { get; set; }
        public int MaxLength { get; set; } = 255;

        internal override bool IsMultiline => Multiline;
        internal override int EditMaxLength => MaxLength;
    }

    /// <summary>A number shown with a fixed count of decimals and an optional thousands separator.</summary>
    public class NumberCellType : BaseCellType
    {
        public int DecimalPlaces { get; set; } = 2;
        public bool ShowSeparator { get; set; }
        public double MinimumValue { get; set; } = -99999999999999;
        public double MaximumValue { get; set; } = 99999999999999;
        public LeadingZero LeadingZero { get; set; } = LeadingZero.UseRegional;
        public bool NegativeRed { get; set; }
        /// <summary>False: a zero value shows as an empty cell.</summary>
        public bool ShowZero { get; set; } = true;

        internal virtual string Prefix => "";

        internal static bool TryNumber(object value, out decimal d)
        {
            d = 0;
            if (value == null || value is DBNull) return false;
            if (value is string s)
                return decimal.TryParse(s.Replace(",", ""), NumberStyles.Number | NumberStyles.AllowCurrencySymbol, CultureInfo.InvariantCulture, out d);
            if (value is bool) return false;
            try { d = Convert.ToDecimal(value, CultureInfo.InvariantCulture); return true; }
            catch (Exception) { return false; }
        }

        string Digits(decimal d, bool separators)
        {
            int places = Math.Max(0, Math.Min(DecimalPlaces, 15));
            d = Math.Round(d, places, MidpointRounding.AwayFromZero);
            var nf = CultureInfo.InvariantCulture.NumberFormat;
            string s = d.ToString((separators ? "#,##0" : "0") + (places > 0 ? "." + new string('0', places) : ""), nf);
            if (LeadingZero == LeadingZero.No)
            {
                if (s.StartsWith("0" + nf.NumberDecimalSeparator)) s = s.Substring(1);
                else if (s.StartsWith("-0" + nf.NumberDecimalSeparator)) s = "-" + s.Substring(2);
            }
            return s;
        }

        internal override string Format(object value, IFormatProvider info, string format)
        {
            if (!TryNumber(value, out decimal d)) return value is string s ? s : "";
            if (d == 0 && !ShowZero) return "";
            string t = Digits(Math.Abs(d), ShowSeparator);
            return (d < 0 && t.Trim('0', '.', ',') != "" ? "-" : "") + Prefix + t;
        }

        internal override string EditText(object value, IFormatProvider info, string format)
            => TryNumber(value, out decimal d) ? Digits(d, false) : "";

        internal override object Parse(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            string t = text.Trim();
            if (!string.IsNullOrEmpty(Prefix)) t = t.Replace(Prefix, "");
            t = t.Replace(",", "");
            t = t.Normalize(System.Text.NormalizationForm.FormKC);
            if (!double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out double d)) return null;
            d = Math.Round(d, Math.Max(0, Math.Min(DecimalPlaces, 15)), MidpointRounding.AwayFromZero);
            return Math.Max(MinimumValue, Math.Min(MaximumValue, d));
        }

        internal override CellHorizontalAlignment GeneralAlignment(object value) => CellHorizontalAlignment.Right;

        internal override Color TextColor(object value, Color fore)
            => NegativeRed && TryNumber(value, out decimal d) && d < 0 ? Color.Red : fore;
    }

    /// <summary>A number shown as money: like NumberCellType, with the currency symbol in front when asked.</summary>
    public class CurrencyCellType : NumberCellType
    {
        public CurrencyCellType() { DecimalPlaces = 0; ShowSeparator = true; }
        public bool ShowCurrencySymbol { get; set; } = true;
        /// <summary>
        /// The symbol here is fixed whatever the current culture, and this stub has no
        /// CurrencySymbol property, while Spread takes the symbol from the regional settings unless
        /// CurrencySymbol is set.
        /// </summary>
        internal override string Prefix => ShowCurrencySymbol ? "\u00a5" : "";
    }

    /// <summary>A check box: the value is a Boolean, toggled by a click or the space bar.</summary>
    public class CheckBoxCellType : BaseCellType
    {
        internal override EditKind Kind => EditKind.Toggle;

        internal static bool IsChecked(object value)
        {
            if (value == null || value is DBNull) return false;
            if (value is bool b) return b;
            if (IsNumber(value)) return Convert.ToDouble(value, CultureInfo.InvariantCulture) != 0;
            string s = value.ToString();
            return bool.TryParse(s, out b) ? b : s == "1";
        }

        internal override string Format(object value, IFormatProvider info, string format)
            => value == null || value is DBNull ? "" : IsChecked(value) ? "True" : "False";

        internal override object Parse(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            return IsChecked(text);
        }

        internal override void Paint(Graphics g, Rectangle r, object value, string text, Color fore, Font font,
            CellHorizontalAlignment h, CellVerticalAlignment v)
        {
            int size = Math.Min(13, Math.Min(r.Width, r.Height) - 2);
            if (size < 5) return;
            int x = h == CellHorizontalAlignment.Center ? r.X + (r.Width - size) / 2
                : h == CellHorizontalAlignment.Right ? r.Right - size - 3 : r.X + 3;
            int y = v == CellVerticalAlignment.Top ? r.Y + 2 : v == CellVerticalAlignment.Bottom ? r.Bottom - size - 2 : r.Y + (r.Height - size) / 2;
            var box = new Rectangle(x, y, size, size);
            g.FillRectangle(Brushes.White, box);
            g.DrawRectangle(Pens.DimGray, box);
            if (IsChecked(value))
            {
                using (var pen = new Pen(Color.Black, 2))
                    g.DrawLines(pen, new[] { new Point(box.X + 2, box.Y + size / 2), new Point(box.X + size / 2 - 1, box.Bottom - 3), new Point(box.Right - 2, box.Y + 2) });
            }
        }
    }

    /// <summary>A date (and time) shown in the chosen format; typed dates are read in that format or any usual one.</summary>
    public class DateTimeCellType : BaseCellType
    {
        public DateTimeFormat DateTimeFormat { get; set; } = DateTimeFormat.ShortDate;
        public string UserDefinedFormat { get; set; } = "yyyy/MM/dd";
        /// <summary>
        /// Calendar, CalendarSurroundingDaysColor, DateDefault, TimeDefault and MaximumTime are
        /// only stored in this stub, and nothing here reads them. The cell is edited as plain text,
        /// since Kind stays Text. Spread uses these settings for its drop-down calendar and its
        /// time entry.
        /// </summary>
        public Calendar Calendar { get; set; }
        public Color CalendarSurroundingDaysColor { get; set; }
        public DateTime DateDefault { get; set; } = DateTime.Today;
        public DateTime TimeDefault { get; set; }
        public TimeSpan MaximumTime { get; set; } = new TimeSpan(23, 59, 59);

        /// <summary>
        /// ShortDate and LongDate map to fixed patterns here whatever the current culture, while
        /// Spread takes those patterns from the regional settings.
        /// </summary>
        internal string Pattern => DateTimeFormat == DateTimeFormat.UserDefined && !string.IsNullOrEmpty(UserDefinedFormat) ? UserDefinedFormat
            : DateTimeFormat == DateTimeFormat.LongDate ? "yyyy年M月d日" : "yyyy/MM/dd";

        static bool TryDate(object value, out DateTime d)
        {
            d = default(DateTime);
            if (value is DateTime dt) { d = dt; return true; }
            if (value is string s) return TryText(s, null, out d);
            return false;
        }

        static bool TryText(string s, string pattern, out DateTime d)
        {
            s = s.Trim();
            if (pattern != null && DateTime.TryParseExact(s, pattern, CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return true;
            if (s.Length == 8 && DateTime.TryParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out d)) return true;
            return DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)
                || DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, out d);
        }

        internal override string Format(object value, IFormatProvider info, string format)
        {
            if (value == null || value is DBNull) return "";
            return TryDate(value, out DateTime d) ? d.ToString(Pattern, CultureInfo.InvariantCulture) : value.ToString();
        }

        internal override object Parse(string text)
        {
            if (string.IsNullOrEmpty(text)) return null;
            return TryText(text, Pattern, out DateTime d) ? (object)d : null;
        }

        internal override CellHorizontalAlignment GeneralAlignment(object value) => CellHorizontalAlignment.Right;
    }
}
