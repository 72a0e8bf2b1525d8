// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): GcShortcut, the component that gives
// controls shortcut keys. Written from the project's callers. SetShortcuts(control, collection)
// registers keys for a control (or for every control inside a container or form); a key pressed
// while such a control has the focus is taken before the control and the form see it, and runs
// its action on the target object given with the key:
//   "NextControl" / "PreviousControl"  move the focus in tab order (the target's form);
//   any other name                      calls the target's public method of that name with no
//                                       arguments (the editors have ShortcutClear, SwitchDropDown,
//                                       SetZero, SwitchSign).
// A key whose action the target does not have is left to the control, and so are all keys
// while the focused editor's drop-down is open.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public class ShortcutCollection
    {
        private readonly Keys[] _keys;
        private readonly object[] _targets;
        private readonly string[] _actions;

        public ShortcutCollection(Keys[] keys, object[] targets, string[] actions)
        {
            if (keys.Length != targets.Length || keys.Length != actions.Length)
                throw new ArgumentException("keys, targets and actions must have the same length");
            _keys = keys;
            _targets = targets;
            _actions = actions;
        }

        public int Count
        {
            get { return _keys.Length; }
        }

        internal bool Run(Keys key, Control focused)
        {
            for (int i = 0; i < _keys.Length; i++)
            {
                if (_keys[i] == key && GcShortcut.RunAction(_targets[i], _actions[i], focused)) return true;
            }
            return false;
        }
    }

    public class GcShortcut : Component
    {
        private static readonly List<GcShortcut> Live = new List<GcShortcut>();
        private static KeyFilter _filter;
        private readonly Dictionary<Control, ShortcutCollection> _map = new Dictionary<Control, ShortcutCollection>();

        public GcShortcut()
        {
        }

        public GcShortcut(IContainer container) : this()
        {
            container?.Add(this);
        }

        /// <summary>Gives the control these keys (Nothing removes them).</summary>
        public void SetShortcuts(Control control, ShortcutCollection shortcuts)
        {
            if (control == null) return;
            if (shortcuts == null)
            {
                _map.Remove(control);
                return;
            }
            if (!_map.ContainsKey(control)) control.Disposed += (s, e) => _map.Remove(control);
            _map[control] = shortcuts;
            lock (Live)
            {
                if (!Live.Contains(this)) Live.Add(this);
                if (_filter == null)
                {
                    _filter = new KeyFilter();
                    Application.AddMessageFilter(_filter);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                lock (Live) Live.Remove(this);
                _map.Clear();
            }
            base.Dispose(disposing);
        }

        /// <summary>Runs the key for the focused control or the nearest of its containers that has keys.</summary>
        internal static bool ProcessKey(Control focused, Keys key)
        {
            GcShortcut[] all;
            lock (Live) all = Live.ToArray();
            for (var c = focused; c != null; c = c.Parent)
            {
                foreach (var s in all)
                {
                    ShortcutCollection keys;
                    if (s._map.TryGetValue(c, out keys) && keys.Run(key, focused)) return true;
                }
            }
            return false;
        }

        internal static bool RunAction(object target, string action, Control focused)
        {
            if (action == "NextControl" || action == "PreviousControl")
            {
                var form = (target as Control)?.FindForm() ?? target as Form ?? focused.FindForm();
                return form != null && form.SelectNextControl(focused, action == "NextControl", true, true, true);
            }
            var method = target?.GetType().GetMethod(action, Type.EmptyTypes);
            if (method == null) return false;
            method.Invoke(target, null);
            return true;
        }

        /// <summary>Takes key-down messages before the focused control and its form process them.</summary>
        private sealed class KeyFilter : IMessageFilter
        {
            private const int WM_KEYDOWN = 0x100;
            private const int WM_SYSKEYDOWN = 0x104;

            public bool PreFilterMessage(ref Message m)
            {
                if (m.Msg != WM_KEYDOWN && m.Msg != WM_SYSKEYDOWN) return false;
                var focused = Control.FromChildHandle(m.HWnd);
                if (focused == null || (focused as EditBase)?.DroppedDown == true) return false;
                var key = (Keys)((int)(long)m.WParam & 0xFFFF);
                if (key == Keys.ShiftKey || key == Keys.ControlKey || key == Keys.Menu) return false;
                return ProcessKey(focused, key | Control.ModifierKeys);
            }
        }
    }
}
