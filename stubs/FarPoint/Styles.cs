// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): styles. A StyleInfo holds only
// what was set on it; the sheet resolves each cell's look from the cell, its named style, its row,
// its column and the area's default style, in that order.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win.Spread
{
    /// <summary>A set of appearance settings; each property counts only once it has been set.</summary>
    public class StyleInfo
    {
        internal Color? backColor, foreColor, noteIndicatorColor;
        internal Font font;
        internal bool? locked, tabStop, canFocus;
        internal ICellType cellType;
        internal IRenderer renderer;
        internal CellHorizontalAlignment? hAlign;
        internal CellVerticalAlignment? vAlign;
        internal string parent;
        internal VisualStyles? visualStyles;
        internal Action Changed;

        public StyleInfo() { }

        void Touch() => Changed?.Invoke();

        public Color BackColor { get => backColor ?? Color.Empty; set { backColor = value; Touch(); } }
        public Color ForeColor { get => foreColor ?? Color.Empty; set { foreColor = value; Touch(); } }
        public Color NoteIndicatorColor { get => noteIndicatorColor ?? Color.Red; set { noteIndicatorColor = value; Touch(); } }
        internal Font Font { get => font; set { font = value; Touch(); } }
        public bool Locked { get => locked ?? false; set { locked = value; Touch(); } }
        internal bool TabStop { get => tabStop ?? true; set { tabStop = value; Touch(); } }
        internal bool CanFocus { get => canFocus ?? true; set { canFocus = value; Touch(); } }
        public ICellType CellType { get => cellType; set { cellType = value; Touch(); } }
        public IRenderer Renderer { get => renderer; set { renderer = value; Touch(); } }
        public CellHorizontalAlignment HorizontalAlignment { get => hAlign ?? CellHorizontalAlignment.General; set { hAlign = value; Touch(); } }
        public CellVerticalAlignment VerticalAlignment { get => vAlign ?? CellVerticalAlignment.General; set { vAlign = value; Touch(); } }
        /// <summary>Name of the named style whose settings fill in what this style leaves unset.</summary>
        public string Parent { get => parent; set { parent = value; Touch(); } }
        public VisualStyles VisualStyles { get => visualStyles ?? VisualStyles.Auto; set { visualStyles = value; Touch(); } }

    }

    /// <summary>A style with a name, kept in the grid's NamedStyles and referred to by StyleName.</summary>
    public class NamedStyle : StyleInfo
    {
        public NamedStyle(string name) { Name = name; }
        internal string Name { get; }
    }

    public class NamedStyleCollection
    {
        readonly List<NamedStyle> items = new List<NamedStyle>();
        internal Action Changed;

        /// <summary>Adds the style, or replaces the one with the same name.</summary>
        public int Add(NamedStyle style)
        {
            int i = items.FindIndex(s => string.Equals(s.Name, style.Name, StringComparison.OrdinalIgnoreCase));
            style.Changed = () => Changed?.Invoke();
            if (i >= 0) items[i] = style; else { items.Add(style); i = items.Count - 1; }
            Changed?.Invoke();
            return i;
        }

        public void AddRange(NamedStyle[] styles) { foreach (var s in styles) Add(s); }

        internal NamedStyle Find(string name)
        {
            if (name == null) return null;
            return items.Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));
        }
    }

    /// <summary>One grid line setting: its kind and colour.</summary>
    public class GridLine
    {
        public GridLine(GridLineType type, Color color) { Type = type; Color = color; }
        internal GridLineType Type { get; }
        internal Color Color { get; }
    }

    /// <summary>A look for a whole sheet, applied when it is set as the sheet's ActiveSkin.</summary>
    public class SheetSkin
    {
        /// <summary>
        /// The designers pass, in order: name, gray area colour, cell back colour, cell fore colour,
        /// grid line colour, grid lines, header back colour, header fore colour, selection fore colour,
        /// selection back colour, selection border colour, then five colours, eight switches and five
        /// style names that this plain grid keeps only.
        /// </summary>
        public SheetSkin(string name, Color grayAreaBackColor, Color backColor, Color foreColor, Color gridLineColor,
            GridLines gridLines, Color headerBackColor, Color headerForeColor, Color selectionForeColor,
            Color selectionBackColor, Color selectionBorderColor, Color c11, Color c12, Color c13,
            bool b1, bool b2, bool b3, bool b4, bool b5, bool b6, bool b7, bool b8,
            string s1, string s2, string s3, string s4, string s5)
        {
            Name = name; GrayAreaBackColor = grayAreaBackColor; BackColor = backColor; ForeColor = foreColor;
            GridLineColor = gridLineColor; GridLines = gridLines; HeaderBackColor = headerBackColor;
            HeaderForeColor = headerForeColor; SelectionForeColor = selectionForeColor; SelectionBackColor = selectionBackColor;
        }

        internal string Name { get; }
        internal Color GrayAreaBackColor { get; }
        internal Color BackColor { get; }
        internal Color ForeColor { get; }
        internal Color GridLineColor { get; }
        internal GridLines GridLines { get; }
        internal Color HeaderBackColor { get; }
        internal Color HeaderForeColor { get; }
        internal Color SelectionForeColor { get; }
        internal Color SelectionBackColor { get; }

        internal void Apply(SheetView sheet)
        {
            if (!GrayAreaBackColor.IsEmpty) sheet.GrayAreaBackColor = GrayAreaBackColor;
            if (!BackColor.IsEmpty) sheet.DefaultStyle.BackColor = BackColor;
            if (!ForeColor.IsEmpty) sheet.DefaultStyle.ForeColor = ForeColor;
            var line = new GridLine(GridLineType.Flat, GridLineColor.IsEmpty ? Color.FromArgb(210, 210, 210) : GridLineColor);
            var none = new GridLine(GridLineType.None, Color.Empty);
            sheet.HorizontalGridLine = GridLines == GridLines.Both || GridLines == GridLines.Horizontal ? line : none;
            sheet.VerticalGridLine = GridLines == GridLines.Both || GridLines == GridLines.Vertical ? line : none;
            if (!HeaderBackColor.IsEmpty)
            {
                sheet.ColumnHeader.DefaultStyle.BackColor = HeaderBackColor;
                sheet.RowHeader.DefaultStyle.BackColor = HeaderBackColor;
                sheet.SheetCornerStyle.BackColor = HeaderBackColor;
            }
            if (!HeaderForeColor.IsEmpty)
            {
                sheet.ColumnHeader.DefaultStyle.ForeColor = HeaderForeColor;
                sheet.RowHeader.DefaultStyle.ForeColor = HeaderForeColor;
            }
        }
    }
}
