// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): GcTextBox, the text editor. Written
// from the project's callers. What the user types or pastes is filtered by Format (the classes
// of characters allowed: A upper-case, a lower-case, 9 digits, # and @ symbols, K half-width
// katakana, H any half-width character; empty = anything), AllowSpace, AcceptsCrLf and
// AcceptsTabChar, and cut to MaxLength counted in MaxLengthUnit. Full-width letters, digits and
// symbols become half-width, and letters change case, where only that form is allowed.
using System.Text;

namespace GrapeCity.Win.Editors
{
    public class GcTextBox : EditBase
    {
        private string _format = "";

        public string Format
        {
            get { return _format; }
            set { _format = value ?? ""; }
        }

        public AllowSpace AllowSpace { get; set; } = AllowSpace.Both;
        public TabCharMode AcceptsTabChar { get; set; } = TabCharMode.NoControl;
        public LengthUnit MaxLengthUnit { get; set; } = LengthUnit.Char;
        public EllipsisMode Ellipsis { get; set; }
        public bool HighlightText { get; set; }

        protected override bool SelectAllOnFocus
        {
            get { return HighlightText; }
        }

        protected override string OnUserEdit(string text)
        {
            return Filter(text);
        }

        /// <summary>The text with what this editor does not take converted or left out.</summary>
        internal string Filter(string text)
        {
            var sb = new StringBuilder(text.Length);
            int units = 0;
            foreach (char ch in text)
            {
                char c = ch;
                if (c == '\r' || c == '\n')
                {
                    if (AcceptsCrLf == CrLfMode.Replace) c = ' ';
                    else continue;
                }
                else if (c == '\t')
                {
                    if (AcceptsTabChar == TabCharMode.Replace) c = ' ';
                    else continue;
                }
                if (c == ' ' || c == '\u3000')
                {
                    if (AllowSpace == AllowSpace.None) continue;
                }
                else if (!Accept(ref c)) continue;
                int size = MaxLengthUnit == LengthUnit.Byte ? ByteCount(c) : 1;
                if (MaxLength > 0 && units + size > MaxLength) break;
                units += size;
                sb.Append(c);
            }
            return sb.ToString();
        }

        private bool Accept(ref char c)
        {
            if (_format.Length == 0) return true;
            if (Allowed(c)) return true;
            char half = c >= '\uFF01' && c <= '\uFF5E' ? (char)(c - 0xFEE0) : c;
            foreach (char alt in new[] { half, char.ToUpperInvariant(half), char.ToLowerInvariant(half) })
            {
                if (Allowed(alt)) { c = alt; return true; }
            }
            return false;
        }

        private bool Allowed(char c)
        {
            bool ascii = c >= '!' && c <= '~';
            bool kanaHalf = c >= '\uFF61' && c <= '\uFF9F';
            foreach (char f in _format)
            {
                switch (f)
                {
                    case 'A': if (c >= 'A' && c <= 'Z') return true; break;
                    case 'a': if (c >= 'a' && c <= 'z') return true; break;
                    case '9': if (c >= '0' && c <= '9') return true; break;
                    case '#':
                    case '@': if (ascii && !char.IsLetterOrDigit(c)) return true; break;
                    case 'K': if (kanaHalf) return true; break;
                    case 'H': if (ascii || kanaHalf) return true; break;
                }
            }
            return false;
        }

        /// <summary>Size of a character in Shift-JIS: 1 for ASCII and half-width katakana, else 2.</summary>
        private static int ByteCount(char c)
        {
            return c < 0x80 || (c >= '\uFF61' && c <= '\uFF9F') ? 1 : 2;
        }
    }
}
