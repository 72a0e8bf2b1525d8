// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): the storage behind a sheet.
// Cells live in a per-row dictionary; rows and columns (sizes, visibility, labels, styles) live in
// axes. A sheet's data area and each of its headers is one CellArea over such a store.
using System;
using System.Collections.Generic;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win.Spread
{
    /// <summary>What one cell holds beyond the defaults.</summary>
    internal sealed class CellData
    {
        public object Value;
        public object Tag;
        public int RowSpan = 1, ColumnSpan = 1;
        public StyleInfo Style;
        public string StyleName;
        public IFormatProvider ParseFormatInfo;
        public string ParseFormatString;
    }

    /// <summary>What one row or column holds beyond the defaults.</summary>
    internal sealed class LineData
    {
        public float Size = -1;
        public bool? Visible, Resizable;
        public string Label;
        public object Tag;
        public string DataField;
        public string StyleName;
        public StyleInfo Style;
    }

    /// <summary>The rows or the columns of an area: a count, a default line and the lines that differ from it.</summary>
    internal sealed class Axis
    {
        public List<LineData> Lines = new List<LineData>();
        public LineData Default;
        public int Count;
        public float DefaultSize;

        public Axis(float defaultSize)
        {
            DefaultSize = defaultSize;
            Default = new LineData { Size = defaultSize, Visible = true, Resizable = true };
        }

        public LineData Get(int i, bool create)
        {
            if (i < 0) return Default;
            if (i >= Lines.Count)
            {
                if (!create) return null;
                while (Lines.Count <= i) Lines.Add(null);
            }
            var l = Lines[i];
            if (l == null && create) Lines[i] = l = new LineData();
            return l;
        }

        public float Size(int i)
        {
            var l = i < Lines.Count ? Lines[i] : null;
            if (!(l?.Visible ?? Default.Visible ?? true)) return 0;
            float s = l != null && l.Size >= 0 ? l.Size : Default.Size >= 0 ? Default.Size : DefaultSize;
            return s;
        }

        public bool Visible(int i) => (i < Lines.Count ? Lines[i]?.Visible : null) ?? Default.Visible ?? true;

        public void Insert(int at, int n)
        {
            if (at < Lines.Count) Lines.InsertRange(at, new LineData[n]);
            Count += n;
        }

        public void Remove(int at, int n)
        {
            if (at < Lines.Count) Lines.RemoveRange(at, Math.Min(n, Lines.Count - at));
            Count = Math.Max(0, Count - n);
        }

        public void SetCount(int n)
        {
            Count = Math.Max(0, n);
            if (Lines.Count > Count) Lines.RemoveRange(Count, Lines.Count - Count);
        }
    }

    /// <summary>Cells of one area, by row then column.</summary>
    internal sealed class CellStore
    {
        public List<Dictionary<int, CellData>> Rows = new List<Dictionary<int, CellData>>();

        public CellData Get(int r, int c, bool create)
        {
            if (r < 0 || c < 0) return null;
            if (r >= Rows.Count)
            {
                if (!create) return null;
                while (Rows.Count <= r) Rows.Add(null);
            }
            var row = Rows[r];
            if (row == null)
            {
                if (!create) return null;
                Rows[r] = row = new Dictionary<int, CellData>();
            }
            if (!row.TryGetValue(c, out var d) && create) row[c] = d = new CellData();
            return d;
        }

        public void InsertRows(int at, int n) { if (at < Rows.Count) Rows.InsertRange(at, new Dictionary<int, CellData>[n]); }

        public void RemoveRows(int at, int n) { if (at < Rows.Count) Rows.RemoveRange(at, Math.Min(n, Rows.Count - at)); }

        public void TrimRows(int count) { if (Rows.Count > count) Rows.RemoveRange(count, Rows.Count - count); }

        public void ShiftColumns(int at, int n)
        {
            for (int r = 0; r < Rows.Count; r++)
            {
                var row = Rows[r];
                if (row == null) continue;
                var moved = new Dictionary<int, CellData>();
                foreach (var kv in row)
                {
                    if (kv.Key < at) moved[kv.Key] = kv.Value;
                    else if (n > 0) moved[kv.Key + n] = kv.Value;
                    else if (kv.Key >= at - n) moved[kv.Key + n] = kv.Value;
                }
                Rows[r] = moved;
            }
        }

        public void TrimColumns(int count)
        {
            foreach (var row in Rows)
                if (row != null) foreach (var k in new List<int>(row.Keys)) if (k >= count) row.Remove(k);
        }
    }

    /// <summary>
    /// A rectangle of cells with its own store: the data area, the column header, the row header or the
    /// column footer. RowAxis and ColumnAxis may be shared with the data area (a header's columns are the
    /// sheet's columns).
    /// </summary>
    internal sealed class CellArea
    {
        public SheetView Sheet;
        public CellStore Store = new CellStore();
        public Axis RowAxis, ColumnAxis;
        public StyleInfo DefaultStyle = new StyleInfo();
        /// <summary>Whether row and column styles take part in a cell's look (only in the data area).</summary>
        public bool UseRowStyles, UseColumnStyles;
        public bool IsData;
        /// <summary>Set once a cell of the area spans more than one row or column.</summary>
        public bool HasSpans;

        public int RowCount => RowAxis.Count;
        public int ColumnCount => ColumnAxis.Count;

        public void Touch() => Sheet?.Touch();

        public CellData Data(int r, int c, bool create) => Store.Get(r, c, create);

        NamedStyle Named(string name) => name == null ? null : Sheet?.FindNamedStyle(name);

        /// <summary>The style layers of a cell, strongest first.</summary>
        public IEnumerable<StyleInfo> Layers(int r, int c)
        {
            var d = Data(r, c, false);
            if (d != null)
            {
                if (d.Style != null) yield return d.Style;
                foreach (var s in Chain(Named(d.StyleName))) yield return s;
            }
            if (UseRowStyles)
            {
                var l = RowAxis.Get(r, false);
                if (l != null) { if (l.Style != null) yield return l.Style; foreach (var s in Chain(Named(l.StyleName))) yield return s; }
            }
            if (UseColumnStyles)
            {
                var l = ColumnAxis.Get(c, false);
                if (l != null) { if (l.Style != null) yield return l.Style; foreach (var s in Chain(Named(l.StyleName))) yield return s; }
            }
            if (UseRowStyles && RowAxis.Default.Style != null) yield return RowAxis.Default.Style;
            if (UseColumnStyles && ColumnAxis.Default.Style != null) yield return ColumnAxis.Default.Style;
            yield return DefaultStyle;
            foreach (var s in Chain(Named(DefaultStyle.parent))) yield return s;
        }

        IEnumerable<StyleInfo> Chain(StyleInfo s)
        {
            for (int depth = 0; s != null && depth < 8; depth++)
            {
                yield return s;
                s = Named(s.parent);
            }
        }

        public T Resolve<T>(int r, int c, Func<StyleInfo, T?> pick, T fallback) where T : struct
        {
            foreach (var s in Layers(r, c)) { var v = pick(s); if (v.HasValue) return v.Value; }
            return fallback;
        }

        public T ResolveRef<T>(int r, int c, Func<StyleInfo, T> pick) where T : class
        {
            foreach (var s in Layers(r, c)) { var v = pick(s); if (v != null) return v; }
            return null;
        }

        public ICellType CellTypeAt(int r, int c) => ResolveRef(r, c, s => s.cellType);

        public BaseCellType TypeAt(int r, int c) => CellTypeAt(r, c) as BaseCellType ?? General;

        internal static readonly GeneralCellType General = new GeneralCellType();

        public bool LockedAt(int r, int c) => Resolve(r, c, s => s.locked, false);

        public string TextAt(int r, int c)
        {
            var d = Data(r, c, false);
            return TypeAt(r, c).Format(d?.Value, d?.ParseFormatInfo, d?.ParseFormatString);
        }

        /// <summary>The cell whose span covers (r, c), or (r, c) itself.</summary>
        public void SpanAnchor(int r, int c, out int ar, out int ac)
        {
            ar = r; ac = c;
            if (!HasSpans) return;
            for (int rr = Math.Min(r, Store.Rows.Count - 1); rr >= 0 && rr >= r - 50; rr--)
            {
                var row = Store.Rows[rr];
                if (row == null) continue;
                foreach (var kv in row)
                {
                    var d = kv.Value;
                    if ((d.RowSpan > 1 || d.ColumnSpan > 1) && kv.Key <= c && kv.Key + d.ColumnSpan > c && rr + d.RowSpan > r)
                    { ar = rr; ac = kv.Key; return; }
                }
            }
        }

        public void InsertRows(int at, int n) { Store.InsertRows(at, n); }

        public void RemoveRows(int at, int n) { Store.RemoveRows(at, n); }
    }
}
