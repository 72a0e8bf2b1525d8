// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): GcIme and ReadingStringOutput. Written
// from the project's callers. SetReadingStringOutput(source, output) stores, per control, where
// the reading of what is typed into it goes. There is no input method here to ask for readings,
// so the reading is taken from the typed text itself: the kana, long-vowel marks, letters,
// digits and spaces that the user inserts into the source are appended to the output control in
// katakana (Katakana) or hiragana (Hiragana, ConvertHiragana); kanji add nothing.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public class ReadingStringOutput
    {
        public ReadingStringOutput(Control target) : this(target, ReadingStringOutputMode.Katakana)
        {
        }

        public ReadingStringOutput(Control target, ReadingStringOutputMode mode)
        {
            Target = target;
            Mode = mode;
        }

        public Control Target { get; }
        public ReadingStringOutputMode Mode { get; }

        /// <summary>The reading of inserted text in this output's kana.</summary>
        internal string Reading(string inserted)
        {
            var sb = new StringBuilder();
            foreach (char c in inserted)
            {
                bool hiragana = c >= '\u3041' && c <= '\u3096';
                bool katakana = c >= '\u30A1' && c <= '\u30F6';
                if (hiragana && Mode == ReadingStringOutputMode.Katakana) sb.Append((char)(c + 0x60));
                else if (katakana && Mode != ReadingStringOutputMode.Katakana) sb.Append((char)(c - 0x60));
                else if (hiragana || katakana || c == '\u30FC' || c == ' ' || c == '\u3000' || char.IsLetterOrDigit(c) && c < 0x3000 || c >= '\uFF10' && c <= '\uFF5A') sb.Append(c);
                else if (c >= '\uFF66' && c <= '\uFF9F') sb.Append(c);
            }
            return sb.ToString();
        }
    }

    public class GcIme : Component
    {
        private readonly Dictionary<Control, ReadingStringOutput> _outputs = new Dictionary<Control, ReadingStringOutput>();
        private readonly Dictionary<Control, string> _lastText = new Dictionary<Control, string>();

        public GcIme()
        {
        }

        public GcIme(IContainer container) : this()
        {
            container?.Add(this);
        }

        /// <summary>Sends the reading of what is typed into the control to the output (Nothing stops it).</summary>
        public void SetReadingStringOutput(Control control, ReadingStringOutput output)
        {
            if (control == null) return;
            if (!_outputs.ContainsKey(control)) control.TextChanged += Source_TextChanged;
            if (output == null)
            {
                control.TextChanged -= Source_TextChanged;
                _outputs.Remove(control);
                _lastText.Remove(control);
                return;
            }
            _outputs[control] = output;
            _lastText[control] = control.Text;
        }

        private void Source_TextChanged(object sender, EventArgs e)
        {
            var source = (Control)sender;
            string before = _lastText[source];
            string now = source.Text;
            _lastText[source] = now;
            var editor = source as EditBase;
            if (editor != null ? !editor.IsUserEdit : !source.Focused) return;
            int start = 0;
            while (start < before.Length && start < now.Length && before[start] == now[start]) start++;
            int end = 0;
            while (end < before.Length - start && end < now.Length - start && before[before.Length - 1 - end] == now[now.Length - 1 - end]) end++;
            var output = _outputs[source];
            string reading = output.Reading(now.Substring(start, now.Length - start - end));
            if (reading.Length == 0 || output.Target == null) return;
            output.Target.Text += reading;
            var target = output.Target as EditBase;
            if (target != null) target.Modified = true;
        }
    }
}
