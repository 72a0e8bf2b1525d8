// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): EditBase, the common base of the text,
// number, date and combo editors. Written from the project's callers. It is a WinForms TextBox
// that keeps a Modified flag of its own (set by what the user does, left alone by code that sets
// Text or Value), shows its side buttons, hosts a drop-down (list or calendar) on the form below
// the editor without taking the focus from it, steps its value with the spin keys, and shows
// DisabledBackColor/DisabledForeColor while disabled. The side buttons are child controls at the
// right edge; the text keeps clear of them through the text box's right margin (Mono: the width
// of its text view; Windows: EM_SETMARGINS).
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public class DropDownOpeningEventArgs : CancelEventArgs
    {
    }

    /// <summary>Spin settings: whether the value steps by spin buttons and the Up/Down keys.</summary>
    public class SpinSettings
    {
        public bool AllowSpin { get; set; } = true;
        public bool SpinOnKeys { get; set; } = true;
        public bool Wrap { get; set; } = true;
    }

    /// <summary>Drop-down settings of an editor.</summary>
    public class DropDown
    {
        public bool AllowDrop { get; set; } = true;
        public bool AllowResize { get; set; } = true;
    }

    public class EditBase : TextBox, ISupportInitialize
    {
        private int _internalSet;
        private bool _modified;
        private bool _userEdit;
        private string _shownText = "";
        private bool _hadMargin;
        private Control _dropDown;
        private ContentAlignment _contentAlignment = ContentAlignment.MiddleLeft;
        private Color _disabledBackColor = SystemColors.Control;
        private Color _disabledForeColor = SystemColors.GrayText;
        private Color _enabledBackColor, _enabledForeColor;
        private bool _showingDisabledColors;

        public EditBase()
        {
            SideButtons = new SideButtonCollection(this);
        }

        /// <summary>Designers bracket the settings with BeginInit/EndInit; every setting here takes
        /// effect when it is set, so there is nothing to hold back.</summary>
        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        public SideButtonCollection SideButtons { get; }
        public SpinSettings Spin { get; } = new SpinSettings();
        public DropDown DropDown { get; } = new DropDown();
        public CrLfMode AcceptsCrLf { get; set; } = CrLfMode.NoControl;
        public FlatStyleEx FlatStyle { get; set; }

        public ContentAlignment ContentAlignment
        {
            get { return _contentAlignment; }
            set
            {
                _contentAlignment = value;
                int a = (int)value;
                TextAlign = (a & 0x444) != 0 ? HorizontalAlignment.Right
                          : (a & 0x222) != 0 ? HorizontalAlignment.Center
                          : HorizontalAlignment.Left;
            }
        }

        public Color DisabledBackColor
        {
            get { return _disabledBackColor; }
            set { _disabledBackColor = value; if (_showingDisabledColors) base.BackColor = value; }
        }

        public Color DisabledForeColor
        {
            get { return _disabledForeColor; }
            set { _disabledForeColor = value; if (_showingDisabledColors) base.ForeColor = value; }
        }

        /// <summary>True once the user has changed the content; code that sets Text or Value leaves it as it is.</summary>
        public new bool Modified
        {
            get { return _modified; }
            set
            {
                if (_modified == value) return;
                _modified = value;
                ModifiedChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public new event EventHandler ModifiedChanged;
        public event EventHandler<DropDownOpeningEventArgs> DropDownOpening;
        public event EventHandler DropDownClosed;

        /// <summary>Text set by code: no user edit, no filtering, Modified unchanged.</summary>
        public override string Text
        {
            get { return base.Text; }
            set { SetTextInternal(value); }
        }

        /// <summary>Whether the editor's drop-down (list or calendar) is open.</summary>
        public bool DroppedDown
        {
            get { return _dropDown != null; }
            set
            {
                if (value == DroppedDown) return;
                if (value) OpenDropDown(); else CloseDropDown();
            }
        }

        /// <summary>Whether the user may change the content now (enabled and not read-only).</summary>
        internal protected virtual bool UserCanChange
        {
            get { return Enabled && !ReadOnly; }
        }

        /// <summary>Shortcut action: opens the drop-down when it is closed and closes it when it is open.</summary>
        public void SwitchDropDown()
        {
            DroppedDown = !DroppedDown;
        }

        /// <summary>Shortcut action: clears the content as if the user had deleted it.</summary>
        public virtual void ShortcutClear()
        {
            if (!UserCanChange || base.Text.Length == 0) return;
            SetTextInternal("");
            Modified = true;
        }

        protected bool IsSettingText
        {
            get { return _internalSet > 0; }
        }

        /// <summary>Replaces the shown text without treating it as the user's edit.</summary>
        protected void SetTextInternal(string text)
        {
            _internalSet++;
            try { base.Text = text ?? ""; }
            finally { _internalSet--; }
        }

        /// <summary>The user changed the text: returns the text to keep (the same, or filtered).</summary>
        protected virtual string OnUserEdit(string text)
        {
            return text;
        }

        /// <summary>True while TextChanged is raised for a change that the user made.</summary>
        internal bool IsUserEdit
        {
            get { return _userEdit; }
        }

        /// <summary>Steps the value by one unit up (+1) or down (-1). Returns false when there is nothing to step.</summary>
        internal protected virtual bool SpinBy(int direction, bool byUser)
        {
            return false;
        }

        /// <summary>The content of the drop-down, or null when the editor has none.</summary>
        protected virtual Control CreateDropDown()
        {
            return null;
        }

        /// <summary>A key pressed while the drop-down is open (Escape has already been handled);
        /// sets Handled for the keys that it uses.</summary>
        protected virtual void OnDropDownKeyDown(KeyEventArgs e)
        {
        }

        /// <summary>Ends a user edit made outside the text box (spin, list, calendar, shortcut).</summary>
        protected void MarkUserChange()
        {
            Modified = true;
        }

        protected virtual bool SelectAllOnFocus
        {
            get { return false; }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            string before = _shownText;
            string text = base.Text;
            _shownText = text;
            if (_internalSet > 0)
            {
                base.OnTextChanged(e);
                ApplyButtonMargin();
                return;
            }
            string keep = OnUserEdit(text);
            if (keep != before) Modified = true;
            _userEdit = true;
            try
            {
                if (keep == text)
                {
                    base.OnTextChanged(e);
                    ApplyButtonMargin();
                    return;
                }
                int caret = Math.Max(0, SelectionStart - (text.Length - keep.Length));
                SetTextInternal(keep);
                SelectionStart = Math.Min(caret, keep.Length);
            }
            finally
            {
                _userEdit = false;
            }
        }

        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
            if (SelectAllOnFocus && IsHandleCreated) BeginInvoke((MethodInvoker)SelectAll);
        }

        protected override void OnLostFocus(EventArgs e)
        {
            CloseDropDown();
            base.OnLostFocus(e);
        }

        /// <summary>The arrow keys (and Enter/Escape while the drop-down is open) go to the editor,
        /// not to the form's focus movement.</summary>
        protected override bool IsInputKey(Keys keyData)
        {
            Keys key = keyData & Keys.KeyCode;
            bool alt = (keyData & Keys.Alt) == Keys.Alt;
            if (key == Keys.Up || key == Keys.Down || key == Keys.Left || key == Keys.Right) return !alt || key == Keys.Down;
            if ((key == Keys.Enter || key == Keys.Escape) && DroppedDown) return true;
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            if (DroppedDown)
            {
                if (e.KeyCode == Keys.Escape)
                {
                    CloseDropDown();
                    e.Handled = true;
                }
                else OnDropDownKeyDown(e);
                return;
            }
            if (e.KeyCode == Keys.Down && e.Alt && UserCanChange)
            {
                OpenDropDown();
                e.Handled = DroppedDown;
            }
            else if ((e.KeyCode == Keys.Up || e.KeyCode == Keys.Down) && e.Modifiers == Keys.None
                     && Spin.AllowSpin && Spin.SpinOnKeys && UserCanChange)
            {
                e.Handled = SpinBy(e.KeyCode == Keys.Up ? 1 : -1, true);
            }
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            if (!Enabled && !_showingDisabledColors)
            {
                _enabledBackColor = BackColor;
                _enabledForeColor = ForeColor;
                _showingDisabledColors = true;
                base.BackColor = _disabledBackColor;
                base.ForeColor = _disabledForeColor;
            }
            else if (Enabled && _showingDisabledColors)
            {
                _showingDisabledColors = false;
                if (BackColor == _disabledBackColor) base.BackColor = _enabledBackColor;
                if (ForeColor == _disabledForeColor) base.ForeColor = _enabledForeColor;
            }
            if (!Enabled) CloseDropDown();
            base.OnEnabledChanged(e);
        }

        private void OpenDropDown()
        {
            if (DroppedDown || !Enabled) return;
            var args = new DropDownOpeningEventArgs();
            DropDownOpening?.Invoke(this, args);
            if (args.Cancel || !DropDown.AllowDrop) return;
            var form = FindForm();
            var content = form == null ? null : CreateDropDown();
            if (content == null) return;
            var p = form.PointToClient(PointToScreen(new Point(-2, Height - 2)));
            if (p.Y + content.Height > form.ClientSize.Height && p.Y - Height - content.Height >= 0)
                p.Y -= Height + content.Height;
            if (p.X + content.Width > form.ClientSize.Width)
                p.X = Math.Max(0, form.ClientSize.Width - content.Width);
            content.Location = p;
            form.Controls.Add(content);
            content.BringToFront();
            _dropDown = content;
        }

        /// <summary>Closes the drop-down, if open, and raises DropDownClosed.</summary>
        protected void CloseDropDown()
        {
            var content = _dropDown;
            if (content == null) return;
            _dropDown = null;
            content.Parent?.Controls.Remove(content);
            content.Dispose();
            DropDownClosed?.Invoke(this, EventArgs.Empty);
        }

        private static readonly FieldInfo MonoDocument = typeof(TextBoxBase).GetField("document", BindingFlags.Instance | BindingFlags.NonPublic);

        [DllImport("user32.dll")]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);

        /// <summary>Keeps the text left of the side buttons.</summary>
        internal void ApplyButtonMargin()
        {
            int margin = 0;
            foreach (var b in SideButtons)
            {
                if (b.View != null && b.Visible) margin += b.View.Width;
            }
            if (!IsHandleCreated || (margin == 0 && !_hadMargin)) return;
            _hadMargin = margin > 0;
            var doc = MonoDocument?.GetValue(this);
            if (doc == null)
            {
                SendMessage(Handle, 0xD3, (IntPtr)2, (IntPtr)(margin << 16));
                return;
            }
            const BindingFlags any = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
            doc.GetType().GetProperty("ViewPortWidth", any)?.SetValue(doc, Math.Max(1, ClientSize.Width - margin));
            doc.GetType().GetMethod("RecalculateAlignments", any, null, Type.EmptyTypes, null)?.Invoke(doc, null);
            Invalidate();
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            ApplyButtonMargin();
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            ApplyButtonMargin();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) CloseDropDown();
            base.Dispose(disposing);
        }
    }
}
