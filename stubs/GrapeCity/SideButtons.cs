// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): the side buttons of the editors
// (drop-down and spin buttons) and their collection. Written from the project's callers: each
// button is drawn as a small non-focusable button at the right edge of its editor; a drop-down
// button opens or closes the editor's drop-down, a spin button steps its value.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    public abstract class SideButtonBase : Component
    {
        private bool _enabled = true;
        private bool _visible = true;
        internal EditBase Owner;
        internal Control View;

        public string Name { get; set; }

        public bool Enabled
        {
            get { return _enabled; }
            set { _enabled = value; if (View != null) View.Enabled = value; }
        }

        public bool Visible
        {
            get { return _visible; }
            set
            {
                _visible = value;
                if (View == null) return;
                View.Visible = value;
                Owner.ApplyButtonMargin();
            }
        }

        internal abstract Control CreateView();

        internal void Attach(EditBase owner)
        {
            Owner = owner;
            View = CreateView();
            View.Enabled = _enabled;
            View.Visible = _visible;
            View.Dock = DockStyle.Right;
            View.Width = 16;
            owner.Controls.Add(View);
            owner.ApplyButtonMargin();
        }

        internal void Detach()
        {
            var owner = Owner;
            if (View != null && owner != null) owner.Controls.Remove(View);
            View?.Dispose();
            View = null;
            Owner = null;
            owner?.ApplyButtonMargin();
        }

        /// <summary>A button that takes no focus, so a click leaves the editor focused.</summary>
        internal sealed class ArrowButton : Button
        {
            private readonly bool _up;

            public ArrowButton(bool up)
            {
                _up = up;
                SetStyle(ControlStyles.Selectable, false);
                TabStop = false;
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                base.OnPaint(e);
                int cx = Width / 2, cy = Height / 2;
                var pts = _up
                    ? new[] { new Point(cx - 3, cy + 2), new Point(cx + 4, cy + 2), new Point(cx, cy - 2) }
                    : new[] { new Point(cx - 3, cy - 1), new Point(cx + 4, cy - 1), new Point(cx, cy + 3) };
                e.Graphics.FillPolygon(Enabled ? Brushes.Black : Brushes.Gray, pts);
            }
        }
    }

    /// <summary>Opens and closes the editor's drop-down (list, calendar) or raises DropDownOpening.</summary>
    public class DropDownButton : SideButtonBase
    {
        internal override Control CreateView()
        {
            var b = new ArrowButton(false);
            b.Click += (s, e) =>
            {
                if (Owner == null || !Owner.Enabled) return;
                if (!Owner.Focused) Owner.Focus();
                Owner.SwitchDropDown();
            };
            return b;
        }
    }

    /// <summary>Two stacked arrows that step the editor's value up and down.</summary>
    public class SpinButton : SideButtonBase
    {
        internal override Control CreateView()
        {
            var panel = new Panel();
            var up = new ArrowButton(true) { Dock = DockStyle.Top };
            var down = new ArrowButton(false) { Dock = DockStyle.Fill };
            panel.Resize += (s, e) => up.Height = panel.Height / 2;
            up.Click += (s, e) => Step(1);
            down.Click += (s, e) => Step(-1);
            panel.Controls.Add(down);
            panel.Controls.Add(up);
            return panel;
        }

        private void Step(int direction)
        {
            if (Owner == null || !Owner.UserCanChange) return;
            if (!Owner.Focused) Owner.Focus();
            Owner.SpinBy(direction, true);
        }
    }

    public class SideButtonCollection : Collection<SideButtonBase>
    {
        private readonly EditBase _owner;

        internal SideButtonCollection(EditBase owner) { _owner = owner; }

        public void AddRange(SideButtonBase[] buttons)
        {
            foreach (var b in buttons) Add(b);
        }

        protected override void InsertItem(int index, SideButtonBase item)
        {
            base.InsertItem(index, item);
            item.Attach(_owner);
        }

        protected override void RemoveItem(int index)
        {
            this[index].Detach();
            base.RemoveItem(index);
        }

        protected override void ClearItems()
        {
            foreach (var b in this) b.Detach();
            base.ClearItems();
        }

        protected override void SetItem(int index, SideButtonBase item)
        {
            this[index].Detach();
            base.SetItem(index, item);
            item.Attach(_owner);
        }
    }
}
