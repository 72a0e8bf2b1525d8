// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): the handles through which code
// reads and writes cells, rows and columns (Cells(r, c), Rows(i), Columns(i)). A handle may cover a
// range; setting a property sets it on every cell or line of the range, reading reads the first.
using System;
using System.Collections.Generic;
using System.Drawing;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win.Spread
{
    public class Cells
    {
        internal readonly CellArea Area;
        internal Cells(CellArea area) { Area = area; }

        public Cell this[int row, int column] => new Cell(Area, row, column, row, column);
        public Cell this[int row, int column, int row2, int column2] => new Cell(Area, row, column, row2, column2);
        public Cell Get(int row, int column) => this[row, column];
        public Cell Get(int row, int column, int row2, int column2) => this[row, column, row2, column2];
    }

    /// <summary>One cell, or a block of cells from (Row, Column) to (Row2, Column2).</summary>
    public class Cell
    {
        internal readonly CellArea Area;
        internal readonly int R, C, R2, C2;

        internal Cell(CellArea area, int r, int c, int r2, int c2)
        {
            Area = area;
            // -1 stands for all rows or all columns.
            if (r < 0) { r = 0; r2 = Math.Max(0, area.RowCount - 1); }
            if (c < 0) { c = 0; c2 = Math.Max(0, area.ColumnCount - 1); }
            R = Math.Min(r, r2); R2 = Math.Max(r, r2); C = Math.Min(c, c2); C2 = Math.Max(c, c2);
        }

        void Each(Action<CellData> set)
        {
            for (int r = R; r <= R2; r++)
                for (int c = C; c <= C2; c++) set(Area.Data(r, c, true));
            Area.Touch();
        }

        void Style(Action<StyleInfo> set) => Each(d => set(d.Style ?? (d.Style = new StyleInfo())));

        CellData First => Area.Data(R, C, false);

        public object Value
        {
            get => First?.Value;
            set => Each(d => d.Value = value);
        }

        /// <summary>The value as the cell's type formats it; setting parses the text into the value.</summary>
        public string Text
        {
            get => Area.TextAt(R, C);
            set
            {
                for (int r = R; r <= R2; r++)
                    for (int c = C; c <= C2; c++) Area.Data(r, c, true).Value = Area.TypeAt(r, c).Parse(value);
                Area.Touch();
            }
        }

        public object Tag { get => First?.Tag; set => Each(d => d.Tag = value); }
        public int RowSpan { get => First?.RowSpan ?? 1; set { Area.Data(R, C, true).RowSpan = Math.Max(1, value); Spanned(value); } }
        public int ColumnSpan { get => First?.ColumnSpan ?? 1; set { Area.Data(R, C, true).ColumnSpan = Math.Max(1, value); Spanned(value); } }

        void Spanned(int n) { if (n > 1) Area.HasSpans = true; Area.Touch(); }
        public string StyleName { get => First?.StyleName; set => Each(d => d.StyleName = value); }
        public IFormatProvider ParseFormatInfo { get => First?.ParseFormatInfo; set => Each(d => d.ParseFormatInfo = value); }
        public string ParseFormatString { get => First?.ParseFormatString; set => Each(d => d.ParseFormatString = value); }

        public ICellType CellType { get => Area.CellTypeAt(R, C); set => Style(s => s.cellType = value); }
        public bool Locked { get => Area.LockedAt(R, C); set => Style(s => s.locked = value); }
        public bool TabStop { get => Area.Resolve(R, C, s => s.tabStop, true); set => Style(s => s.tabStop = value); }
        public Color BackColor { get => Area.Resolve(R, C, s => s.backColor, Color.Empty); set => Style(s => s.backColor = value); }
        public Color ForeColor { get => Area.Resolve(R, C, s => s.foreColor, Color.Empty); set => Style(s => s.foreColor = value); }
        public CellHorizontalAlignment HorizontalAlignment
        {
            get => Area.Resolve(R, C, s => s.hAlign, CellHorizontalAlignment.General);
            set => Style(s => s.hAlign = value);
        }
        public CellVerticalAlignment VerticalAlignment
        {
            get => Area.Resolve(R, C, s => s.vAlign, CellVerticalAlignment.General);
            set => Style(s => s.vAlign = value);
        }
    }

    /// <summary>Common part of a row or column handle: one line, a range of lines, all lines (-1) or the default line.</summary>
    public abstract class AxisLine
    {
        internal readonly CellArea Area;
        internal readonly Axis Axis;
        internal readonly int I1, I2;
        internal readonly bool IsDefault, IsRow;

        internal AxisLine(CellArea area, Axis axis, int i1, int i2, bool isDefault, bool isRow)
        {
            Area = area; Axis = axis; I1 = Math.Min(i1, i2); I2 = Math.Max(i1, i2); IsDefault = isDefault; IsRow = isRow;
        }

        bool All => !IsDefault && I1 < 0;

        internal LineData Read => IsDefault || All ? Axis.Default : Axis.Get(I1, false) ?? Empty;
        static readonly LineData Empty = new LineData();

        internal void Set(Action<LineData> set)
        {
            if (IsDefault) set(Axis.Default);
            else if (All)
            {
                set(Axis.Default);
                foreach (var l in Axis.Lines) if (l != null) set(l);
            }
            else for (int i = I1; i <= I2; i++) set(Axis.Get(i, true));
            Area.Sheet?.OnLinesChanged();
        }

        internal void SetStyle(Action<StyleInfo> set) => Set(l => set(l.Style ?? (l.Style = new StyleInfo())));

        internal T Pick<T>(Func<StyleInfo, T?> pick, T fallback) where T : struct
        {
            var l = Read;
            var v = l.Style == null ? null : pick(l.Style);
            if (v.HasValue) return v.Value;
            var def = Axis.Default.Style == null ? null : pick(Axis.Default.Style);
            return def ?? fallback;
        }

        internal T PickRef<T>(Func<StyleInfo, T> pick) where T : class
        {
            var l = Read;
            return (l.Style == null ? null : pick(l.Style)) ?? (Axis.Default.Style == null ? null : pick(Axis.Default.Style));
        }

        internal float SizeValue
        {
            get { var l = Read; return l.Size >= 0 ? l.Size : Axis.Default.Size >= 0 ? Axis.Default.Size : Axis.DefaultSize; }
            set => Set(l => l.Size = value);
        }

        public bool Visible { get => Read.Visible ?? Axis.Default.Visible ?? true; set => Set(l => l.Visible = value); }
        public bool Resizable { get => Read.Resizable ?? Axis.Default.Resizable ?? true; set => Set(l => l.Resizable = value); }
        public string StyleName { get => Read.StyleName; set => Set(l => l.StyleName = value); }
        public ICellType CellType { get => PickRef(s => s.cellType); set => SetStyle(s => s.cellType = value); }
        public bool Locked { get => Pick(s => s.locked, Area.DefaultStyle.Locked); set => SetStyle(s => s.locked = value); }
        public Color BackColor { get => Pick(s => s.backColor, Color.Empty); set => SetStyle(s => s.backColor = value); }
        public Color ForeColor { get => Pick(s => s.foreColor, Color.Empty); set => SetStyle(s => s.foreColor = value); }
        public VisualStyles VisualStyles { get => Pick(s => s.visualStyles, VisualStyles.Auto); set => SetStyle(s => s.visualStyles = value); }
        public CellHorizontalAlignment HorizontalAlignment
        {
            get => Pick(s => s.hAlign, CellHorizontalAlignment.General);
            set => SetStyle(s => s.hAlign = value);
        }
        public CellVerticalAlignment VerticalAlignment
        {
            get => Pick(s => s.vAlign, CellVerticalAlignment.General);
            set => SetStyle(s => s.vAlign = value);
        }

        /// <summary>The header text of the line: the header cell next to the data (last header row or column).</summary>
        public string Label
        {
            get
            {
                var h = HeaderCell();
                return h == null ? Read.Label : h.Text;
            }
            set
            {
                var h = HeaderCell();
                if (h != null) h.Value = value; else Set(l => l.Label = value);
            }
        }

        Cell HeaderCell()
        {
            var sheet = Area.Sheet;
            if (sheet == null || !Area.IsData || I1 < 0) return null;
            if (IsRow)
            {
                var rh = sheet.RowHeader.Area;
                return rh.ColumnCount == 0 ? null : new Cell(rh, I1, rh.ColumnCount - 1, I1, rh.ColumnCount - 1);
            }
            var ch = sheet.ColumnHeader.Area;
            return ch.RowCount == 0 ? null : new Cell(ch, ch.RowCount - 1, I1, ch.RowCount - 1, I1);
        }
    }

    public class Row : AxisLine
    {
        internal Row(CellArea area, int i1, int i2, bool isDefault) : base(area, area.RowAxis, i1, i2, isDefault, true) { }
        public float Height { get => SizeValue; set => SizeValue = value; }
    }

    public class Column : AxisLine
    {
        internal Column(CellArea area, int i1, int i2, bool isDefault) : base(area, area.ColumnAxis, i1, i2, isDefault, false) { }
        public float Width { get => SizeValue; set => SizeValue = value; }
        /// <summary>Name of the data column this column shows when the sheet is bound to a DataSource.</summary>
        public string DataField { get => Read.DataField; set => Set(l => l.DataField = value); }

        /// <summary>The width that shows the widest text of the column, its header included.</summary>
        public float GetPreferredWidth()
        {
            var sheet = Area.Sheet;
            if (sheet == null || I1 < 0) return SizeValue;
            var fallback = sheet.Owner?.Font ?? System.Windows.Forms.Control.DefaultFont;
            int best = 0;
            void Measure(CellArea a, int r, string text)
            {
                if (string.IsNullOrEmpty(text)) return;
                var font = a.ResolveRef(r, I1, st => st.font) ?? fallback;
                best = Math.Max(best, System.Windows.Forms.TextRenderer.MeasureText(text, font).Width + 6);
            }
            for (int r = 0; r < sheet.RowCount; r++) Measure(sheet.Data, r, sheet.Data.TextAt(r, I1));
            var ch = sheet.ColHead;
            for (int r = 0; r < ch.RowCount; r++) Measure(ch, r, FpSpread.HeaderText(sheet, ch, r, I1));
            return best;
        }
    }

    public class Rows
    {
        readonly CellArea area;
        internal Rows(CellArea a) { area = a; }
        public Row this[int index] => new Row(area, index, index, false);
        public Row this[int index, int index2] => new Row(area, index, index2, false);
        public Row Get(int index) => this[index];
        public Row Get(int index, int index2) => this[index, index2];
        public Row Default => new Row(area, -1, -1, true);
        /// <summary>The number of rows; setting it on the data area sets the sheet's RowCount.</summary>
        public int Count
        {
            get => area.RowCount;
            set { if (area.IsData) area.Sheet.RowCount = value; else area.RowAxis.SetCount(value); }
        }
    }

    public class Columns
    {
        readonly CellArea area;
        internal Columns(CellArea a) { area = a; }
        public Column this[int index] => new Column(area, index, index, false);
        public Column this[int index, int index2] => new Column(area, index, index2, false);
        public Column Get(int index) => this[index];
        public Column Get(int index, int index2) => this[index, index2];
        public Column Default => new Column(area, -1, -1, true);
        /// <summary>
        /// Read-only in this stub, unlike Spread, where setting Columns.Count changes the number of
        /// columns as Rows.Count does above.
        /// </summary>
        public int Count => area.ColumnCount;
        /// <summary>Inserts count columns before index.</summary>
        public void Add(int index, int count) => area.Sheet.AddColumns(index, count);
        /// <summary>Removes every column.</summary>
        public void Clear() => area.Sheet.RemoveColumns(0, area.ColumnCount);
    }
}
