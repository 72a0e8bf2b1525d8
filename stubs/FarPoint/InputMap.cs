// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): key bindings. Each grid has one
// map for keys pressed while the grid has focus and one for keys pressed while its cell editor has it;
// a map binds a keystroke to one of the SpreadActions.
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace FarPoint.Win.Spread
{
    public enum InputMapMode { WhenFocused, WhenAncestorOfFocused }

    public sealed class Keystroke
    {
        public Keystroke(Keys keyCode, Keys modifiers) { KeyCode = keyCode & Keys.KeyCode; Modifiers = modifiers & Keys.Modifiers; }
        internal Keys KeyCode { get; }
        internal Keys Modifiers { get; }
        public override bool Equals(object obj) => obj is Keystroke k && k.KeyCode == KeyCode && k.Modifiers == Modifiers;
        public override int GetHashCode() => (int)(KeyCode | Modifiers);
    }

    /// <summary>The things a key can be bound to.</summary>
    public sealed class SpreadActions
    {
        readonly string name;
        SpreadActions(string name) { this.name = name; }
        public override string ToString() => name;

        /// <summary>
        /// This stub defines only movement and editing actions; the library's SpreadActions also
        /// has many others, such as the clipboard copy, cut and paste actions.
        /// </summary>
        internal static readonly object None = new SpreadActions("None");
        public static readonly object MoveToNextRow = new SpreadActions("MoveToNextRow");
        public static readonly object MoveToPreviousRow = new SpreadActions("MoveToPreviousRow");
        internal static readonly object MoveToNextColumn = new SpreadActions("MoveToNextColumn");
        internal static readonly object MoveToPreviousColumn = new SpreadActions("MoveToPreviousColumn");
        internal static readonly object MoveToNextColumnWrap = new SpreadActions("MoveToNextColumnWrap");
        internal static readonly object MoveToPreviousColumnWrap = new SpreadActions("MoveToPreviousColumnWrap");
        internal static readonly object MoveToFirstColumn = new SpreadActions("MoveToFirstColumn");
        internal static readonly object MoveToLastColumn = new SpreadActions("MoveToLastColumn");
        internal static readonly object MoveToFirstCell = new SpreadActions("MoveToFirstCell");
        internal static readonly object MoveToLastCell = new SpreadActions("MoveToLastCell");
        internal static readonly object MoveToNextPageOfRows = new SpreadActions("MoveToNextPageOfRows");
        internal static readonly object MoveToPreviousPageOfRows = new SpreadActions("MoveToPreviousPageOfRows");
        internal static readonly object StartEditing = new SpreadActions("StartEditing");
        internal static readonly object CancelEditing = new SpreadActions("CancelEditing");
    }

    public class InputMap
    {
        readonly Dictionary<Keystroke, object> map = new Dictionary<Keystroke, object>();

        public void Put(Keystroke keystroke, object action) => map[keystroke] = action;

        /// <summary>The action bound to the keystroke; null when none.</summary>
        internal object Get(Keystroke keystroke) => map.TryGetValue(keystroke, out var a) ? a : null;

        internal static InputMap DefaultFor(InputMapMode mode)
        {
            var m = new InputMap();
            void Put(Keys k, Keys mods, object a) => m.Put(new Keystroke(k, mods), a);
            Put(Keys.Up, Keys.None, SpreadActions.MoveToPreviousRow);
            Put(Keys.Down, Keys.None, SpreadActions.MoveToNextRow);
            Put(Keys.Enter, Keys.None, SpreadActions.MoveToNextRow);
            Put(Keys.Enter, Keys.Shift, SpreadActions.MoveToPreviousRow);
            Put(Keys.Tab, Keys.None, SpreadActions.MoveToNextColumnWrap);
            Put(Keys.Tab, Keys.Shift, SpreadActions.MoveToPreviousColumnWrap);
            Put(Keys.PageDown, Keys.None, SpreadActions.MoveToNextPageOfRows);
            Put(Keys.PageUp, Keys.None, SpreadActions.MoveToPreviousPageOfRows);
            Put(Keys.Escape, Keys.None, SpreadActions.CancelEditing);
            if (mode == InputMapMode.WhenFocused)
            {
                Put(Keys.Left, Keys.None, SpreadActions.MoveToPreviousColumn);
                Put(Keys.Right, Keys.None, SpreadActions.MoveToNextColumn);
                Put(Keys.Home, Keys.None, SpreadActions.MoveToFirstColumn);
                Put(Keys.End, Keys.None, SpreadActions.MoveToLastColumn);
                Put(Keys.Home, Keys.Control, SpreadActions.MoveToFirstCell);
                Put(Keys.End, Keys.Control, SpreadActions.MoveToLastCell);
                Put(Keys.F2, Keys.None, SpreadActions.StartEditing);
            }
            return m;
        }
    }
}
