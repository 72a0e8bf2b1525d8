// Stand-in for GrapeCity InputMan (GrapeCity.Win.Editors): GcComboBox and its list items. Written
// from the project's callers. The list holds ListItems whose SubItems are the columns; the text
// of an item is its first column. SelectedIndex counts every item, hidden ones (Visible = False)
// too; hidden items are left out of the drop-down and skipped by the keys. DropDownList lets the
// user only pick (from the drop-down, with Up/Down when spinning is allowed, or by typing the
// first letter; Up picks the item above, Down the one below); DropDown also takes typed text and
// selects the item whose text it matches.
using System;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Windows.Forms;

namespace GrapeCity.Win.Editors
{
    /// <summary>
    /// Keeps the combo box's items and selection in step: every insert, removal, clear or
    /// replacement in ListItemCollection calls the owner's ItemsChanged, which closes any open
    /// drop-down and then clears, shifts or re-texts the selection. When an insert or removal only
    /// shifts the selected index, the index is adjusted directly and SelectedIndexChanged is not
    /// raised. Code, keys and the drop-down all select through SelectItem and then
    /// SetSelectedIndex, which raises the event only when the index actually changes. The drop-down
    /// is a new PopupList of the visible items, built only when the user can change the value and
    /// forgotten once it is disposed.
    /// </summary>
    public class SubItem
    {
        public SubItem()
        {
        }

        public SubItem(object value)
        {
            Value = value;
        }

        public SubItem(object value, string format, ContentAlignment alignment, bool multiline, bool ellipsis)
        {
            Value = value;
        }

        public object Value { get; set; }
    }

    public class SubItemCollection : Collection<SubItem>
    {
        public void AddRange(SubItem[] items)
        {
            foreach (var i in items) Add(i);
        }
    }

    public class ListItem
    {
        private bool _visible = true;
        internal GcComboBox Owner;

        public ListItem()
        {
        }

        public ListItem(params SubItem[] subItems)
        {
            SubItems.AddRange(subItems);
        }

        public SubItemCollection SubItems { get; } = new SubItemCollection();
        public object Tag { get; set; }

        /// <summary>The text of the first column.</summary>
        public string Text
        {
            get { return SubItems.Count == 0 ? "" : Convert.ToString(SubItems[0].Value); }
            set
            {
                if (SubItems.Count == 0) SubItems.Add(new SubItem(value));
                else SubItems[0].Value = value;
            }
        }

        public bool Visible
        {
            get { return _visible; }
            set { _visible = value; Owner?.CloseList(); }
        }
    }

    public class ListItemCollection : Collection<ListItem>
    {
        private readonly GcComboBox _owner;

        internal ListItemCollection(GcComboBox owner) { _owner = owner; }

        /// <summary>Adds an item of one column holding the text.</summary>
        public ListItem Add(string text)
        {
            var item = new ListItem(new SubItem(text));
            Add(item);
            return item;
        }

        public void AddRange(ListItem[] items)
        {
            foreach (var i in items) Add(i);
        }

        protected override void InsertItem(int index, ListItem item)
        {
            base.InsertItem(index, item);
            item.Owner = _owner;
            _owner.ItemsChanged(index, 1);
        }

        protected override void RemoveItem(int index)
        {
            this[index].Owner = null;
            base.RemoveItem(index);
            _owner.ItemsChanged(index, -1);
        }

        protected override void ClearItems()
        {
            foreach (var i in this) i.Owner = null;
            base.ClearItems();
            _owner.ItemsChanged(0, int.MinValue);
        }

        protected override void SetItem(int index, ListItem item)
        {
            this[index].Owner = null;
            base.SetItem(index, item);
            item.Owner = _owner;
            _owner.ItemsChanged(index, 0);
        }
    }

    public class ListHeaderPane
    {
        public bool Visible { get; set; } = true;
    }

    public class ListItemStyle
    {
        public Color BackColor { get; set; } = SystemColors.Control;
        public Color ForeColor { get; set; } = SystemColors.GrayText;
    }

    public class GcComboBox : EditBase
    {
        private int _selectedIndex = -1;
        private bool _readOnly;
        private ComboBoxStyle _dropDownStyle = ComboBoxStyle.DropDown;
        private PopupList _list;

        public GcComboBox()
        {
            Items = new ListItemCollection(this);
            SideButtons.Add(new DropDownButton());
        }

        public ListItemCollection Items { get; }
        public ListHeaderPane ListHeaderPane { get; } = new ListHeaderPane();
        public ListItemStyle ListDisabledItemStyle { get; } = new ListItemStyle();
        public bool HighlightText { get; set; }

        public event EventHandler SelectedIndexChanged;

        public ComboBoxStyle DropDownStyle
        {
            get { return _dropDownStyle; }
            set { _dropDownStyle = value; base.ReadOnly = _readOnly || value == ComboBoxStyle.DropDownList; }
        }

        /// <summary>Read-only: the user can neither type nor pick.</summary>
        public new bool ReadOnly
        {
            get { return _readOnly; }
            set { _readOnly = value; base.ReadOnly = value || _dropDownStyle == ComboBoxStyle.DropDownList; }
        }

        public int SelectedIndex
        {
            get { return _selectedIndex; }
            set { SelectItem(value, false); }
        }

        public ListItem SelectedItem
        {
            get { return _selectedIndex >= 0 ? Items[_selectedIndex] : null; }
            set { SelectItem(value == null ? -1 : Items.IndexOf(value), false); }
        }

        /// <summary>Text set by code selects the item of that text (none when no item has it).</summary>
        public override string Text
        {
            get { return base.Text; }
            set
            {
                int index = Find(value ?? "");
                if (index < 0 && _dropDownStyle != ComboBoxStyle.DropDownList)
                {
                    SetTextInternal(value);
                    SetSelectedIndex(-1, false);
                }
                else SelectItem(index, false);
            }
        }

        internal protected override bool UserCanChange
        {
            get { return Enabled && !_readOnly; }
        }

        protected override bool SelectAllOnFocus
        {
            get { return HighlightText; }
        }

        public override void ShortcutClear()
        {
            if (UserCanChange) SelectItem(-1, true);
        }

        internal void CloseList()
        {
            DroppedDown = false;
        }

        internal void ItemsChanged(int index, int delta)
        {
            CloseList();
            if (delta == int.MinValue) SelectItem(-1, false);
            else if (delta < 0 && index == _selectedIndex) SelectItem(-1, false);
            else if (delta != 0 && _selectedIndex >= index) _selectedIndex += delta;
            else if (delta == 0 && index == _selectedIndex) SetTextInternal(Items[index].Text);
        }

        internal protected override bool SpinBy(int direction, bool byUser)
        {
            if (!Spin.AllowSpin) return false;
            int next = NextVisible(_selectedIndex, -direction, Spin.Wrap);
            if (next >= 0) SelectItem(next, byUser);
            return true;
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || _dropDownStyle != ComboBoxStyle.DropDownList || char.IsControl(e.KeyChar)) return;
            e.Handled = true;
            if (!UserCanChange) return;
            string key = e.KeyChar.ToString();
            int i = _list != null ? _list.HighlightedIndex : _selectedIndex;
            for (int n = 0; n < Items.Count; n++)
            {
                i = (i + 1) % Items.Count;
                if (Items[i].Visible && Items[i].Text.StartsWith(key, StringComparison.OrdinalIgnoreCase))
                {
                    if (_list != null) _list.Highlight(i); else SelectItem(i, true);
                    return;
                }
            }
        }

        protected override string OnUserEdit(string text)
        {
            SetSelectedIndex(Find(text), true);
            return text;
        }

        protected override Control CreateDropDown()
        {
            if (!UserCanChange) return null;
            _list = new PopupList(this);
            _list.Disposed += (s, e) => _list = null;
            return _list;
        }

        protected override void OnDropDownKeyDown(KeyEventArgs e)
        {
            if (_list == null) return;
            if (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
            {
                int next = NextVisible(_list.HighlightedIndex, e.KeyCode == Keys.Up ? -1 : 1, false);
                if (next >= 0) _list.Highlight(next);
                e.Handled = true;
            }
            else if (e.KeyCode == Keys.Enter)
            {
                Pick(_list.HighlightedIndex);
                e.Handled = true;
            }
        }

        /// <summary>The picked item is selected before the list closes, so DropDownClosed sees it.</summary>
        private void Pick(int index)
        {
            if (index >= 0) SelectItem(index, true);
            DroppedDown = false;
        }

        private int NextVisible(int from, int direction, bool wrap)
        {
            int i = from;
            for (int n = 0; n < Items.Count; n++)
            {
                i += direction;
                if (i < 0 || i >= Items.Count)
                {
                    if (!wrap) return -1;
                    i = i < 0 ? Items.Count - 1 : 0;
                }
                if (Items[i].Visible) return i;
            }
            return -1;
        }

        private int Find(string text)
        {
            for (int i = 0; i < Items.Count; i++)
            {
                if (Items[i].Text == text) return i;
            }
            return -1;
        }

        private void SelectItem(int index, bool byUser)
        {
            if (index < -1 || index >= Items.Count) index = -1;
            SetTextInternal(index >= 0 ? Items[index].Text : "");
            SetSelectedIndex(index, byUser);
        }

        private void SetSelectedIndex(int index, bool byUser)
        {
            if (index == _selectedIndex) return;
            _selectedIndex = index;
            if (byUser) MarkUserChange();
            SelectedIndexChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>The drop-down list: the visible items, one column per SubItem; it takes no focus.</summary>
        private sealed class PopupList : ListBox
        {
            private readonly GcComboBox _owner;
            private readonly int[] _columnWidths;

            public PopupList(GcComboBox owner)
            {
                _owner = owner;
                SetStyle(ControlStyles.Selectable, false);
                TabStop = false;
                Font = owner.Font;
                DrawMode = DrawMode.OwnerDrawFixed;
                ItemHeight = Font.Height + 2;
                int columns = 1;
                foreach (var item in owner.Items) columns = Math.Max(columns, item.SubItems.Count);
                _columnWidths = new int[columns];
                foreach (var item in owner.Items)
                {
                    if (!item.Visible) continue;
                    Items.Add(item);
                    for (int c = 0; c < item.SubItems.Count; c++)
                        _columnWidths[c] = Math.Max(_columnWidths[c], TextRenderer.MeasureText(Convert.ToString(item.SubItems[c].Value), Font).Width + 6);
                }
                int width = 4;
                foreach (int w in _columnWidths) width += w;
                Width = Math.Max(owner.Width, width);
                Height = Math.Max(1, Math.Min(Items.Count, 12)) * ItemHeight + 4;
                Highlight(owner._selectedIndex);
            }

            public int HighlightedIndex
            {
                get { return SelectedItem == null ? -1 : _owner.Items.IndexOf((ListItem)SelectedItem); }
            }

            public void Highlight(int index)
            {
                SelectedIndex = index >= 0 ? Items.IndexOf(_owner.Items[index]) : -1;
            }

            protected override void OnMouseDown(MouseEventArgs e)
            {
                int i = IndexFromPoint(e.Location);
                if (i >= 0) _owner.Pick(_owner.Items.IndexOf((ListItem)Items[i]));
            }

            protected override void OnDrawItem(DrawItemEventArgs e)
            {
                e.DrawBackground();
                if (e.Index < 0) return;
                var item = (ListItem)Items[e.Index];
                int x = e.Bounds.X + 2;
                for (int c = 0; c < item.SubItems.Count; c++)
                {
                    var bounds = new Rectangle(x, e.Bounds.Y, _columnWidths[c], e.Bounds.Height);
                    TextRenderer.DrawText(e.Graphics, Convert.ToString(item.SubItems[c].Value), Font, bounds, e.ForeColor, TextFormatFlags.Left | TextFormatFlags.VerticalCenter);
                    x += _columnWidths[c];
                }
            }
        }
    }
}
