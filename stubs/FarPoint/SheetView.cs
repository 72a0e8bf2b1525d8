// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): a sheet with its data area,
// headers, active cell, selections, row and column operations and data binding.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using FarPoint.Win.Spread.Model;

namespace FarPoint.Win.Spread
{
    /// <summary>
    /// Imitates a Spread sheet as four cell areas built in Reset: the data area shares its row axis
    /// with the row header and its column axis with the column header and footer, so resizing,
    /// inserting or removing rows or columns updates each area on that axis. Changes are reported
    /// to the owning grid through Touch and OnLinesChanged, and these calls do nothing while the
    /// sheet is in no grid. The selection model keeps a list of blocks that row inserts and
    /// removals shift or drop, while column inserts and removals leave them as they are. Adding a
    /// sheet to a collection sets its Owner, first taking it out of another grid's collection.
    /// </summary>
    public class ColumnHeader
    {
        internal readonly CellArea Area;
        internal readonly SheetView Sheet;
        internal ColumnHeader(SheetView sheet, CellArea area) { Sheet = sheet; Area = area; }

        public int RowCount
        {
            get => Area.RowCount;
            set { Area.RowAxis.SetCount(value); Area.Store.TrimRows(Area.RowCount); Sheet.Touch(); }
        }
        public Cells Cells => new Cells(Area);
        public Rows Rows => new Rows(Area);
        public Columns Columns => new Columns(Area);
        public StyleInfo DefaultStyle => Area.DefaultStyle;
        public HeaderAutoText AutoText { get; set; } = HeaderAutoText.Letters;
        /// <summary>Header row that shows the automatic text; -1 is the last row.</summary>
        internal int AutoTextIndex { get; set; } = -1;
        bool visible = true;
        public bool Visible { get => visible; set { visible = value; Sheet.Touch(); } }
        public GridLine HorizontalGridLine { get; set; } = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
        public GridLine VerticalGridLine { get; set; } = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
    }

    public class RowHeader
    {
        internal readonly CellArea Area;
        internal readonly SheetView Sheet;
        internal RowHeader(SheetView sheet, CellArea area) { Sheet = sheet; Area = area; }

        public int ColumnCount
        {
            get => Area.ColumnCount;
            set { Area.ColumnAxis.SetCount(value); Area.Store.TrimColumns(Area.ColumnCount); Sheet.Touch(); }
        }
        public Cells Cells => new Cells(Area);
        public Rows Rows => new Rows(Area);
        public Columns Columns => new Columns(Area);
        public StyleInfo DefaultStyle => Area.DefaultStyle;
        public HeaderAutoText AutoText { get; set; } = HeaderAutoText.Numbers;
        internal int AutoTextIndex { get; set; } = -1;
        bool visible = true;
        public bool Visible { get => visible; set { visible = value; Sheet.Touch(); } }
        public GridLine HorizontalGridLine { get; set; } = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
        public GridLine VerticalGridLine { get; set; } = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
    }

    /// <summary>Footer rows under the columns; kept with their styles, shown only when Visible.</summary>
    public class ColumnFooter
    {
        internal readonly CellArea Area;
        internal ColumnFooter(CellArea area) { Area = area; }
        public int RowCount { get => Area.RowCount; set => Area.RowAxis.SetCount(value); }
        public Cells Cells => new Cells(Area);
        public Rows Rows => new Rows(Area);
        public Columns Columns => new Columns(Area);
        public StyleInfo DefaultStyle => Area.DefaultStyle;
        public bool Visible { get; set; }
        public GridLine HorizontalGridLine { get; set; } = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
        public GridLine VerticalGridLine { get; set; } = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
    }

    /// <summary>The filter bar's settings; this grid keeps them and shows no filter bar.</summary>
    public class FilterBar
    {
        public StyleInfo DefaultStyle { get; internal set; } = new StyleInfo();
    }

    /// <summary>The models behind a sheet that code reaches through Models.</summary>
    public class SheetViewModels
    {
        internal SheetViewModels(SheetSelectionModel selection) { Selection = selection; }
        public SheetSelectionModel Selection { get; }
    }

    public class SheetView : ISupportInitialize
    {
        internal Axis RowAxis, ColumnAxis;
        internal CellArea Data, ColHead, RowHead, ColFoot;
        internal FpSpread Owner;
        /// <summary>First scrolling row and column shown by the grid for this sheet.</summary>
        internal int ViewTop, ViewLeft;
        readonly NamedStyleCollection ownStyles = new NamedStyleCollection();
        int activeRow, activeColumn;
        SheetSelectionModel selection;

        public SheetView() { Reset(); }
        public SheetView(string name) : this() { SheetName = name; }

        /// <summary>Puts the sheet back to an empty 500 x 26 sheet with default settings.</summary>
        public void Reset()
        {
            RowAxis = new Axis(20) { Count = 500 };
            ColumnAxis = new Axis(60) { Count = 26 };
            Data = new CellArea { Sheet = this, RowAxis = RowAxis, ColumnAxis = ColumnAxis, UseRowStyles = true, UseColumnStyles = true, IsData = true };
            ColHead = new CellArea { Sheet = this, RowAxis = new Axis(20) { Count = 1 }, ColumnAxis = ColumnAxis };
            RowHead = new CellArea { Sheet = this, RowAxis = RowAxis, ColumnAxis = new Axis(35) { Count = 1 } };
            ColFoot = new CellArea { Sheet = this, RowAxis = new Axis(20) { Count = 1 }, ColumnAxis = ColumnAxis };
            ColHead.DefaultStyle.BackColor = SystemColors.Control;
            RowHead.DefaultStyle.BackColor = SystemColors.Control;
            Data.DefaultStyle.BackColor = SystemColors.Window;
            Data.DefaultStyle.ForeColor = SystemColors.WindowText;
            foreach (var a in new[] { Data, ColHead, RowHead, ColFoot }) a.DefaultStyle.Changed = Touch;
            ColumnHeader = new ColumnHeader(this, ColHead);
            RowHeader = new RowHeader(this, RowHead);
            ColumnFooter = new ColumnFooter(ColFoot);
            FilterBar = new FilterBar();
            SheetCornerStyle = new StyleInfo { BackColor = SystemColors.Control };
            ColumnFooterSheetCornerStyle = new StyleInfo();
            FilterBarHeaderStyle = new StyleInfo();
            selection = new SheetSelectionModel(this);
            Models = new SheetViewModels(selection);
            HorizontalGridLine = new GridLine(GridLineType.Flat, Color.FromArgb(210, 210, 210));
            VerticalGridLine = new GridLine(GridLineType.Flat, Color.FromArgb(210, 210, 210));
            SheetCornerHorizontalGridLine = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
            SheetCornerVerticalGridLine = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
            ColumnFooterSheetCornerHorizontalGridLine = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
            ColumnFooterSheetCornerVerticalGridLine = new GridLine(GridLineType.Flat, SystemColors.ControlDark);
            GrayAreaBackColor = SystemColors.AppWorkspace;
            SelectionBackColor = Color.FromArgb(90, 51, 153, 255);
            SelectionForeColor = Color.Empty;
            activeRow = activeColumn = 0;
            ViewTop = ViewLeft = 0;
            FrozenColumnCount = FrozenRowCount = FrozenTrailingRowCount = 0;
            OperationMode = OperationMode.Normal;
            Visible = true;
            Touch();
        }

        internal void Touch() => Owner?.OnSheetChanged(this);
        internal void OnLinesChanged() { Touch(); Owner?.OnSheetLayoutChanged(this); }

        internal NamedStyle FindNamedStyle(string name) => NamedStyles.Find(name);

        // ---- identity and look ----
        string name = "Sheet1";
        public string SheetName { get => name; set { name = value; Owner?.OnSheetLayoutChanged(this); } }
        bool visible = true;
        public bool Visible { get => visible; set { visible = value; Owner?.OnSheetVisibleChanged(this); } }
        /// <summary>Whether Locked cells refuse editing.</summary>
        public bool Protect { get; set; } = true;
        public ReferenceStyle ReferenceStyle { get; set; }
        public VisualStyles VisualStyles { get; set; }
        public Color GrayAreaBackColor { get; set; }
        public Color SelectionBackColor { get; set; }
        public Color SelectionForeColor { get; set; }
        public GridLine HorizontalGridLine { get; set; }
        public GridLine VerticalGridLine { get; set; }
        public GridLine SheetCornerHorizontalGridLine { get; set; }
        public GridLine SheetCornerVerticalGridLine { get; set; }
        public GridLine ColumnFooterSheetCornerHorizontalGridLine { get; set; }
        public GridLine ColumnFooterSheetCornerVerticalGridLine { get; set; }
        public StyleInfo DefaultStyle => Data.DefaultStyle;
        public StyleInfo SheetCornerStyle { get; private set; }
        public StyleInfo ColumnFooterSheetCornerStyle { get; private set; }
        public StyleInfo FilterBarHeaderStyle { get; private set; }
        public ColumnHeader ColumnHeader { get; private set; }
        public RowHeader RowHeader { get; private set; }
        public ColumnFooter ColumnFooter { get; private set; }
        public FilterBar FilterBar { get; private set; }
        public SheetViewModels Models { get; private set; }
        SheetSkin skin;
        public SheetSkin ActiveSkin { get => skin; set { skin = value; value?.Apply(this); Touch(); } }

        /// <summary>The grid's named styles when the sheet is in a grid, else the sheet's own.</summary>
        internal NamedStyleCollection NamedStyles => Owner?.NamedStyles ?? ownStyles;

        int frozenCols, frozenRows, frozenTrailing;
        public int FrozenColumnCount { get => frozenCols; set { frozenCols = Math.Max(0, value); OnLinesChanged(); } }
        public int FrozenRowCount { get => frozenRows; set { frozenRows = Math.Max(0, value); OnLinesChanged(); } }
        public int FrozenTrailingRowCount { get => frozenTrailing; set { frozenTrailing = Math.Max(0, value); OnLinesChanged(); } }

        // ---- size ----
        public int RowCount
        {
            get => RowAxis.Count;
            set
            {
                RowAxis.SetCount(value); Data.Store.TrimRows(RowAxis.Count); RowHead.Store.TrimRows(RowAxis.Count);
                selection.Clip(); ClampActive(); OnLinesChanged();
            }
        }

        public int ColumnCount
        {
            get => ColumnAxis.Count;
            set
            {
                ColumnAxis.SetCount(value);
                foreach (var a in new[] { Data, ColHead, ColFoot }) a.Store.TrimColumns(ColumnAxis.Count);
                selection.Clip(); ClampActive(); OnLinesChanged();
            }
        }

        public Cells Cells => new Cells(Data);
        public Rows Rows => new Rows(Data);
        public Columns Columns => new Columns(Data);

        public void AddRows(int row, int count)
        {
            if (count <= 0) return;
            row = Math.Max(0, Math.Min(row, RowCount));
            RowAxis.Insert(row, count); Data.InsertRows(row, count); RowHead.InsertRows(row, count);
            if (activeRow >= row && activeRow < RowCount - count) activeRow += count;
            selection.ShiftRows(row, count);
            OnLinesChanged();
        }

        internal void RemoveRows(int row, int count)
        {
            if (count <= 0 || row < 0 || row >= RowCount) return;
            count = Math.Min(count, RowCount - row);
            RowAxis.Remove(row, count); Data.RemoveRows(row, count); RowHead.RemoveRows(row, count);
            if (activeRow >= row + count) activeRow -= count;
            selection.ShiftRows(row, -count);
            ClampActive(); OnLinesChanged();
        }

        internal void AddColumns(int column, int count)
        {
            if (count <= 0) return;
            column = Math.Max(0, Math.Min(column, ColumnCount));
            if (column < ColumnAxis.Lines.Count) ColumnAxis.Lines.InsertRange(column, new LineData[count]);
            ColumnAxis.Count += count;
            foreach (var a in new[] { Data, ColHead, ColFoot }) a.Store.ShiftColumns(column, count);
            if (activeColumn >= column && activeColumn < ColumnCount - count) activeColumn += count;
            OnLinesChanged();
        }

        internal void RemoveColumns(int column, int count)
        {
            if (count <= 0 || column < 0 || column >= ColumnCount) return;
            count = Math.Min(count, ColumnCount - column);
            ColumnAxis.Remove(column, count);
            foreach (var a in new[] { Data, ColHead, ColFoot }) a.Store.ShiftColumns(column, -count);
            if (activeColumn >= column + count) activeColumn -= count;
            ClampActive(); OnLinesChanged();
        }

        // ---- active cell ----
        public int ActiveRowIndex { get => activeRow; set => SetActiveCell(value, activeColumn); }
        public int ActiveColumnIndex { get => activeColumn; set => SetActiveCell(activeRow, value); }
        public Cell ActiveCell => RowCount == 0 || ColumnCount == 0 ? null : Cells[activeRow, activeColumn];

        public void SetActiveCell(int row, int column) => SetActiveCell(row, column, true);

        /// <summary>Makes (row, column) the active cell; the selection follows it as the operation mode says.</summary>
        public void SetActiveCell(int row, int column, bool clearSelection)
        {
            Owner?.EndEditFor(this, true);
            activeRow = Math.Max(0, row); activeColumn = Math.Max(0, column);
            if (clearSelection) selection.Collapse();
            Touch();
        }

        internal void SetActiveQuiet(int row, int column) { activeRow = row; activeColumn = column; }

        void ClampActive()
        {
            if (activeRow >= RowCount) activeRow = Math.Max(0, RowCount - 1);
            if (activeColumn >= ColumnCount) activeColumn = Math.Max(0, ColumnCount - 1);
        }

        // ---- selection ----
        OperationMode opMode;
        public OperationMode OperationMode { get => opMode; set { opMode = value; selection.Collapse(); Touch(); } }
        public SelectionPolicy SelectionPolicy { get => selection.SelectionPolicy; set => selection.SelectionPolicy = value; }
        public SelectionUnit SelectionUnit { get => selection.SelectionUnit; set => selection.SelectionUnit = value; }
        public int SelectionCount => selection.Count;
        public CellRange[] GetSelections() => selection.GetSelections();
        public CellRange GetSelection(int index) => selection.GetSelections()[index];

        internal bool RowSelecting => opMode == OperationMode.RowMode || opMode == OperationMode.SingleSelect
            || opMode == OperationMode.MultiSelect || opMode == OperationMode.ExtendedSelect;
        internal SheetSelectionModel Selection => selection;

        // ---- data binding ----
        object dataSource;
        public bool AutoGenerateColumns { get; set; } = true;
        public bool DataAutoCellTypes { get; set; } = true;
        public bool DataAutoSizeColumns { get; set; } = true;

        /// <summary>
        /// Binds the sheet to a DataSet (its first table), DataTable or DataView: the sheet
        /// gets one row per data row and each column shows the data column named by its DataField (or, when
        /// AutoGenerateColumns is on, one column per data column).
        /// </summary>
        public object DataSource
        {
            get => dataSource;
            set
            {
                dataSource = value;
                Owner?.EndEditFor(this, false);
                DataView view = null;
                if (value is DataSet ds)
                {
                    var t = ds.Tables.Count > 0 ? ds.Tables[0] : null;
                    view = t?.DefaultView;
                }
                else if (value is DataTable dt) view = dt.DefaultView;
                else if (value is DataView dv) view = dv;
                if (view == null) return;
                // Values are copied into the sheet's cells once, so later changes to the table do
                // not show here and edits in the sheet do not reach the table, whereas a bound
                // Spread sheet stays linked to its data source.
                Data.Store = new CellStore();
                if (AutoGenerateColumns)
                {
                    ColumnCount = view.Table.Columns.Count;
                    for (int c = 0; c < ColumnCount; c++)
                    {
                        ColumnAxis.Get(c, true).DataField = view.Table.Columns[c].ColumnName;
                        Columns[c].Label = view.Table.Columns[c].ColumnName;
                    }
                }
                RowCount = view.Count;
                var fields = new Dictionary<int, int>();
                for (int c = 0; c < ColumnCount; c++)
                {
                    var f = ColumnAxis.Get(c, false)?.DataField;
                    if (!string.IsNullOrEmpty(f) && view.Table.Columns.Contains(f)) fields[c] = view.Table.Columns.IndexOf(f);
                }
                for (int r = 0; r < view.Count; r++)
                    foreach (var kv in fields)
                    {
                        var v = view[r].Row[kv.Value];
                        if (!(v is DBNull)) Data.Data(r, kv.Key, true).Value = v;
                    }
                activeRow = 0;
                selection.ClearSelection();
                OnLinesChanged();
            }
        }

        // ---- ISupportInitialize ----
        public void BeginInit() { }
        public void EndInit() { Touch(); }
    }

    /// <summary>The sheets of a grid.</summary>
    public class SheetViewCollection : IEnumerable<SheetView>
    {
        readonly FpSpread owner;
        readonly List<SheetView> items = new List<SheetView>();
        internal SheetViewCollection(FpSpread owner) { this.owner = owner; }

        public int Count => items.Count;
        public SheetView this[int index] => items[index];
        public SheetView this[string name] => items.Find(s => string.Equals(s.SheetName, name, StringComparison.OrdinalIgnoreCase));

        public int Add(SheetView sheet) { Insert(items.Count, sheet); return items.Count - 1; }
        public void AddRange(SheetView[] sheets) { foreach (var s in sheets) Add(s); }

        internal void Insert(int index, SheetView sheet)
        {
            if (sheet.Owner != null && sheet.Owner != owner) sheet.Owner.Sheets.Remove(sheet);
            sheet.Owner = owner;
            items.Insert(index, sheet);
            owner.OnSheetsChanged();
        }

        internal void Remove(SheetView sheet) { int i = items.IndexOf(sheet); if (i >= 0) RemoveAt(i); }

        public void RemoveAt(int index)
        {
            var s = items[index];
            owner.EndEditFor(s, false);
            items.RemoveAt(index);
            s.Owner = null;
            owner.OnSheetsChanged();
        }

        internal int IndexOf(SheetView sheet) => items.IndexOf(sheet);

        public IEnumerator<SheetView> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }
}

namespace FarPoint.Win.Spread.Model
{
    /// <summary>A block of cells: Row/Column where it starts and how many rows and columns it spans (-1 for all).</summary>
    public class CellRange
    {
        public CellRange(int row, int column, int rowCount, int columnCount)
        {
            Row = row; Column = column; RowCount = rowCount; ColumnCount = columnCount;
        }
        public int Row { get; }
        public int Column { get; }
        public int RowCount { get; }
        public int ColumnCount { get; }

        internal bool Contains(int r, int c)
            => (Row < 0 || (r >= Row && r < Row + RowCount)) && (Column < 0 || (c >= Column && c < Column + ColumnCount));

        public override string ToString() => $"CellRange({Row}, {Column}, {RowCount}, {ColumnCount})";
    }

    /// <summary>The selected blocks of a sheet.</summary>
    public class SheetSelectionModel
    {
        readonly SheetView sheet;
        readonly List<CellRange> ranges = new List<CellRange>();
        internal SheetSelectionModel(SheetView sheet) { this.sheet = sheet; }

        public SelectionPolicy SelectionPolicy { get; set; } = SelectionPolicy.MultiRange;
        public SelectionUnit SelectionUnit { get; set; } = SelectionUnit.Cell;
        internal int Count => ranges.Count;

        internal CellRange[] GetSelections() => ranges.ToArray();

        public void AddSelection(int row, int column, int rowCount, int columnCount)
        {
            if (SelectionPolicy == SelectionPolicy.Single || SelectionPolicy == SelectionPolicy.Range) ranges.Clear();
            ranges.Add(new CellRange(row, column, rowCount, columnCount));
            Changed();
        }

        internal void SetSelection(int row, int column, int rowCount, int columnCount)
        {
            ranges.Clear();
            ranges.Add(new CellRange(row, column, rowCount, columnCount));
            Changed();
        }

        public void ClearSelection() { if (ranges.Count == 0) return; ranges.Clear(); Changed(); }

        /// <summary>Removes one row from every block that holds it (a row toggled off in multi-select).</summary>
        internal void RemoveRow(int row)
        {
            for (int i = ranges.Count - 1; i >= 0; i--)
            {
                var g = ranges[i];
                if (g.Row < 0 || row < g.Row || row >= g.Row + g.RowCount) continue;
                ranges.RemoveAt(i);
                if (row > g.Row) ranges.Insert(i, new CellRange(g.Row, g.Column, row - g.Row, g.ColumnCount));
                if (row < g.Row + g.RowCount - 1) ranges.Add(new CellRange(row + 1, g.Column, g.Row + g.RowCount - row - 1, g.ColumnCount));
            }
            Changed();
        }

        internal bool Contains(int r, int c) => ranges.Exists(g => g.Contains(r, c));
        internal bool ContainsRow(int r) => ranges.Exists(g => g.Row < 0 || (r >= g.Row && r < g.Row + g.RowCount));

        /// <summary>Brings the selection back to the active cell or row, as after a plain click.</summary>
        internal void Collapse()
        {
            ranges.Clear();
            if (sheet.RowSelecting && sheet.RowCount > 0 && sheet.OperationMode != OperationMode.MultiSelect)
                ranges.Add(new CellRange(sheet.ActiveRowIndex, -1, 1, -1));
            Changed();
        }

        internal void ShiftRows(int at, int n)
        {
            for (int i = ranges.Count - 1; i >= 0; i--)
            {
                var g = ranges[i];
                if (g.Row < 0 || g.Row + g.RowCount <= at) continue;
                if (n < 0 && g.Row < at - n && g.Row + g.RowCount > at) { ranges.RemoveAt(i); continue; }
                ranges[i] = new CellRange(g.Row >= at ? g.Row + n : g.Row, g.Column, g.Row >= at ? g.RowCount : g.RowCount + n, g.ColumnCount);
            }
        }

        internal void Clip()
        {
            ranges.RemoveAll(g => g.Row >= sheet.RowCount || g.Column >= sheet.ColumnCount);
        }

        void Changed() => sheet.Owner?.OnSelectionChanged(sheet);
    }
}
