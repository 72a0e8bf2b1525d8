// Stand-in for FarPoint Spread for Windows Forms (FarPoint.Win.Spread.dll), written for this project
// from the way its screens call the grid. FpSpread is a plain WinForms control drawn with GDI+: it
// shows the active sheet with its column and row headers, frozen rows and columns, scroll bars and a
// sheet tab strip; it selects cells and rows by mouse and keyboard, edits a cell in a text box (check
// boxes toggle), resizes columns and rows from the headers, and raises the events the screens handle.
// Only the members that the project uses are here.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win.Spread
{
    /// <summary>Colours of a sheet tab.</summary>
    public class SheetTab
    {
        public Color BackColor { get; set; } = SystemColors.Control;
        public Color ForeColor { get; set; } = SystemColors.ControlText;
        public Font Font { get; set; }
    }

    public class TabStrip
    {
        public SheetTab ActiveSheetTab { get; } = new SheetTab { BackColor = Color.White };
        public SheetTab DefaultSheetTab { get; } = new SheetTab();
    }

    public class FpSpread : Control, ISupportInitialize
    {
        readonly HScrollBar hbar = new HScrollBar { Visible = false, TabStop = false };
        readonly VScrollBar vbar = new VScrollBar { Visible = false, TabStop = false };
        readonly ControlEditors.GeneralEditor editor;
        internal readonly Dictionary<InputMapMode, InputMap> inputMaps = new Dictionary<InputMapMode, InputMap>();
        int activeSheetIndex = -1;
        bool syncingBars;

        public FpSpread()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw
                     | ControlStyles.UserPaint | ControlStyles.Selectable, true);
            Sheets = new SheetViewCollection(this);
            NamedStyles = new NamedStyleCollection { Changed = RequestPaint };
            editor = new ControlEditors.GeneralEditor(this) { Visible = false, BorderStyle = System.Windows.Forms.BorderStyle.None };
            Controls.Add(hbar); Controls.Add(vbar); Controls.Add(editor);
            hbar.ValueChanged += (s, e) => { if (!syncingBars) SetLeft(ActiveSheet, hbar.Value + FrozenCols(ActiveSheet)); };
            vbar.ValueChanged += (s, e) => { if (!syncingBars) SetTop(ActiveSheet, vbar.Value + FrozenRows(ActiveSheet)); };
            inputMaps[InputMapMode.WhenFocused] = InputMap.DefaultFor(InputMapMode.WhenFocused);
            inputMaps[InputMapMode.WhenAncestorOfFocused] = InputMap.DefaultFor(InputMapMode.WhenAncestorOfFocused);
            BackColor = SystemColors.Control;
        }

        // ================= properties =================
        public SheetViewCollection Sheets { get; }
        public NamedStyleCollection NamedStyles { get; }
        public TabStrip TabStrip { get; } = new TabStrip();

        ScrollBarPolicy hPolicy, vPolicy;
        TabStripPolicy tabPolicy;
        public ScrollBarPolicy HorizontalScrollBarPolicy { get => hPolicy; set { hPolicy = value; RefreshLayout(); } }
        public ScrollBarPolicy VerticalScrollBarPolicy { get => vPolicy; set { vPolicy = value; RefreshLayout(); } }
        public TabStripPolicy TabStripPolicy { get => tabPolicy; set { tabPolicy = value; RefreshLayout(); } }
        public TabStripPlacement TabStripPlacement { get; set; } = TabStripPlacement.Bottom;
        public SelectionBlockOptions SelectionBlockOptions { get; set; } = SelectionBlockOptions.Cells | SelectionBlockOptions.Rows | SelectionBlockOptions.Columns;
        public VisualStyles VisualStyles { get; set; }
        /// <summary>
        /// Stored only: this control draws no text tips for cut-off cell text. In Spread, any
        /// policy other than Off shows them.
        /// </summary>
        public TextTipPolicy TextTipPolicy { get; set; }
        /// <summary>
        /// Stored only: nothing in this class zooms. OnMouseWheel scrolls even with Ctrl held,
        /// where Spread zooms the sheet when this is true.
        /// </summary>
        public bool AllowUserZoom { get; set; } = true;
        /// <summary>
        /// Stored only: nothing in this class reads it, and Perform runs no copy, cut or paste
        /// action, unlike Spread, where this turns on the built-in clipboard keys.
        /// </summary>
        public bool AutoClipboard { get; set; } = true;
        /// <summary>
        /// Stored only: IsSelected paints the selection whether or not the grid has focus, so false
        /// does not hide the selection block when focus leaves, as it does in Spread.
        /// </summary>
        public bool RetainSelectionBlock { get; set; } = true;
        System.Windows.Forms.BorderStyle borderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
        public System.Windows.Forms.BorderStyle BorderStyle { get => borderStyle; set { borderStyle = value; RefreshLayout(); } }

        public int ActiveSheetIndex
        {
            get => activeSheetIndex;
            set
            {
                if (value < 0 || value >= Sheets.Count || value == activeSheetIndex) return;
                EndEdit(true);
                activeSheetIndex = value;
                RefreshLayout();
            }
        }

        public SheetView ActiveSheet
        {
            get => activeSheetIndex >= 0 && activeSheetIndex < Sheets.Count ? Sheets[activeSheetIndex] : null;
            set { int i = Sheets.IndexOf(value); if (i >= 0) ActiveSheetIndex = i; }
        }

        public InputMap GetInputMap(InputMapMode mode) => inputMaps[mode];

        // ================= events =================
        public event CellClickEventHandler CellDoubleClick;
        public event EnterCellEventHandler EnterCell;
        public event LeaveCellEventHandler LeaveCell;
        public event EditorNotifyEventHandler ButtonClicked;
        public event TopChangeEventHandler TopChange;
        public event LeftChangeEventHandler LeftChange;
        public event ColumnWidthChangedEventHandler ColumnWidthChanged;
        public event RowHeightChangedEventHandler RowHeightChanged;

        // ================= notifications from sheets =================
        internal void OnSheetsChanged()
        {
            if (activeSheetIndex < 0 && Sheets.Count > 0) activeSheetIndex = 0;
            if (activeSheetIndex >= Sheets.Count) activeSheetIndex = Sheets.Count - 1;
            RefreshLayout();
        }

        internal void OnSheetChanged(SheetView s) { if (s == ActiveSheet) RequestPaint(); }
        internal void OnSheetLayoutChanged(SheetView s) { if (s == ActiveSheet || tabPolicy != TabStripPolicy.Never) RefreshLayout(); }
        internal void OnSheetVisibleChanged(SheetView s) => RefreshLayout();
        internal void OnSelectionChanged(SheetView s) => OnSheetChanged(s);

        internal void EndEditFor(SheetView s, bool commit) { if (editing && editSheet == s) EndEdit(commit); }

        int initDepth;
        public void BeginInit() { initDepth++; }
        public void EndInit() { if (initDepth > 0) initDepth--; RefreshLayout(); }

        bool layoutDirty, paintPending;

        /// <summary>Scroll bars and editor are placed again before the next paint.</summary>
        void RefreshLayout()
        {
            layoutDirty = true;
            RequestPaint();
        }

        void ApplyLayout()
        {
            if (!layoutDirty || initDepth > 0) return;
            layoutDirty = false;
            var g = Geometry();
            PlaceBars(g);
            PlaceEditor(g);
        }

        /// <summary>Invalidates once until the next paint: sheets change cell by cell while code fills them.</summary>
        void RequestPaint()
        {
            if (paintPending && IsHandleCreated && Visible) return;
            paintPending = true;
            Invalidate();
        }

        protected override void OnResize(EventArgs e) { base.OnResize(e); RefreshLayout(); }

        // ================= viewport =================
        static int FrozenRows(SheetView s) => s == null ? 0 : Math.Min(s.FrozenRowCount, s.RowCount);
        static int FrozenCols(SheetView s) => s == null ? 0 : Math.Min(s.FrozenColumnCount, s.ColumnCount);
        static int Trailing(SheetView s) => s == null ? 0 : Math.Min(s.FrozenTrailingRowCount, Math.Max(0, s.RowCount - FrozenRows(s)));

        /// <summary>Sets the first scrolling column shown; the first two arguments name the viewport and are 0 here.</summary>
        public void SetViewportLeftColumn(int rowViewportIndex, int columnViewportIndex, int column) => SetLeft(ActiveSheet, column);
        public void SetViewportTopRow(int rowViewportIndex, int columnViewportIndex, int row) => SetTop(ActiveSheet, row);
        /// <summary>The grid has one viewport, which is always active.</summary>
        public void SetActiveViewport(int sheetIndex, int rowViewportIndex, int columnViewportIndex) { }
        static int TopOf(SheetView s) => Math.Max(s.ViewTop, FrozenRows(s));
        static int LeftOf(SheetView s) => Math.Max(s.ViewLeft, FrozenCols(s));

        void SetTop(SheetView s, int top)
        {
            if (s == null) return;
            int old = TopOf(s);
            top = Math.Max(FrozenRows(s), Math.Min(top, Math.Max(FrozenRows(s), s.RowCount - Trailing(s) - 1)));
            s.ViewTop = top;
            if (top == old || s != ActiveSheet) return;
            RefreshLayout();
            TopChange?.Invoke(this, new TopChangeEventArgs());
        }

        void SetLeft(SheetView s, int left)
        {
            if (s == null) return;
            int old = LeftOf(s);
            left = Math.Max(FrozenCols(s), Math.Min(left, Math.Max(FrozenCols(s), s.ColumnCount - 1)));
            s.ViewLeft = left;
            if (left == old || s != ActiveSheet) return;
            RefreshLayout();
            LeftChange?.Invoke(this, new LeftChangeEventArgs());
        }

        /// <summary>Scrolls so that the active cell shows at the given place.</summary>
        public void ShowActiveCell(VerticalPosition vertical, HorizontalPosition horizontal)
        {
            var s = ActiveSheet;
            if (s == null) return;
            ShowRow(s, s.ActiveRowIndex, vertical);
            ShowColumn(s, s.ActiveColumnIndex, horizontal);
        }

        void ShowRow(SheetView s, int row, VerticalPosition position)
        {
            if (s == null || row < FrozenRows(s) || row >= s.RowCount - Trailing(s)) return;
            var g = Geometry(s);
            int avail = Math.Max(1, g.Data.Height - g.FrozenH - g.TrailH);
            int top = TopOf(s);
            int rowH = (int)s.RowAxis.Size(row);
            int NearTop(int spaceAbove)
            {
                int t = row, used = rowH;
                while (t > FrozenRows(s) && used + (int)s.RowAxis.Size(t - 1) <= spaceAbove) { t--; used += (int)s.RowAxis.Size(t); }
                return t;
            }
            switch (position)
            {
                case VerticalPosition.Top: top = row; break;
                case VerticalPosition.Bottom: top = NearTop(avail); break;
                case VerticalPosition.Center: top = NearTop((avail + rowH) / 2); break;
                default:
                    if (row < top) top = row;
                    else if (g.RowY(row) + rowH > g.Data.Bottom - g.TrailH) top = NearTop(avail);
                    break;
            }
            SetTop(s, top);
        }

        void ShowColumn(SheetView s, int column, HorizontalPosition position)
        {
            if (s == null || column < FrozenCols(s) || column >= s.ColumnCount) return;
            var g = Geometry(s);
            int avail = Math.Max(1, g.Data.Width - g.FrozenW);
            int left = LeftOf(s);
            int colW = (int)s.ColumnAxis.Size(column);
            int NearLeft(int spaceLeft)
            {
                int l = column, used = colW;
                while (l > FrozenCols(s) && used + (int)s.ColumnAxis.Size(l - 1) <= spaceLeft) { l--; used += (int)s.ColumnAxis.Size(l); }
                return l;
            }
            switch (position)
            {
                case HorizontalPosition.Left: left = column; break;
                case HorizontalPosition.Right: left = NearLeft(avail); break;
                case HorizontalPosition.Center: left = NearLeft((avail + colW) / 2); break;
                default:
                    if (column < left) left = column;
                    else if (g.ColX(column) + colW > g.Data.Right) left = NearLeft(avail);
                    break;
            }
            SetLeft(s, left);
        }

        /// <summary>Where a cell of the active sheet is drawn, in the control's coordinates (empty when scrolled away).</summary>
        public Rectangle GetCellRectangle(int rowViewportIndex, int columnViewportIndex, int row, int column)
        {
            // The two viewport indices are ignored here, because this grid has a single viewport;
            // in Spread they pick the viewport whose position is measured.
            var s = ActiveSheet;
            if (s == null || row < 0 || column < 0 || row >= s.RowCount || column >= s.ColumnCount) return Rectangle.Empty;
            var g = Geometry(s);
            var r = g.CellRect(s.Data, row, column);
            return r.IntersectsWith(g.Data) ? r : Rectangle.Empty;
        }

        // ================= geometry =================
        internal sealed class Geo
        {
            public SheetView S;
            public float[] RowStart, ColStart;
            public Rectangle Inner, Data, Tabs;
            public int RowHeaderW, ColHeaderH, FrozenW, FrozenH, TrailH, Top, Left, Fr, Fc, Ft;
            public bool ShowH, ShowV, ShowTabs;

            public int RowY(int r)
            {
                if (r < Fr) return Data.Y + (int)RowStart[r];
                if (r >= S.RowCount - Ft) return Data.Bottom - (int)(RowStart[S.RowCount] - RowStart[r]);
                return Data.Y + FrozenH + (int)(RowStart[r] - RowStart[Top]);
            }

            public int ColX(int c)
            {
                if (c < Fc) return Data.X + (int)ColStart[c];
                return Data.X + FrozenW + (int)(ColStart[c] - ColStart[Left]);
            }

            public int RowH(int r, int n = 1) => (int)(RowStart[Math.Min(S.RowCount, r + n)] - RowStart[r]);
            public int ColW(int c, int n = 1) => (int)(ColStart[Math.Min(S.ColumnCount, c + n)] - ColStart[c]);

            public Rectangle CellRect(CellArea a, int r, int c)
            {
                var d = a.Data(r, c, false);
                int rs = d?.RowSpan ?? 1, cs = d?.ColumnSpan ?? 1;
                return new Rectangle(ColX(c), RowY(r), ColW(c, cs), RowH(r, rs));
            }

            /// <summary>The row band (frozen, scrolling, trailing) a row is drawn in.</summary>
            public Rectangle RowBand(int r)
            {
                if (r < Fr) return new Rectangle(Data.X, Data.Y, Data.Width, FrozenH);
                if (r >= S.RowCount - Ft) return new Rectangle(Data.X, Data.Bottom - TrailH, Data.Width, TrailH);
                return new Rectangle(Data.X, Data.Y + FrozenH, Data.Width, Math.Max(0, Data.Height - FrozenH - TrailH));
            }

            public Rectangle ColBand(int c)
                => c < Fc ? new Rectangle(Data.X, 0, FrozenW, 0) : new Rectangle(Data.X + FrozenW, 0, Math.Max(0, Data.Width - FrozenW), 0);
        }

        static float[] Prefix(Axis a)
        {
            var p = new float[a.Count + 1];
            for (int i = 0; i < a.Count; i++) p[i + 1] = p[i] + a.Size(i);
            return p;
        }

        static int Sum(Axis a) { float t = 0; for (int i = 0; i < a.Count; i++) t += a.Size(i); return (int)t; }

        int VisibleSheetCount() { int n = 0; foreach (var s in Sheets) if (s.Visible) n++; return n; }

        Geo Geometry() => Geometry(ActiveSheet);

        Geo Geometry(SheetView s)
        {
            var g = new Geo { S = s };
            var inner = ClientRectangle;
            if (borderStyle != System.Windows.Forms.BorderStyle.None) inner.Inflate(-1, -1);
            g.ShowTabs = tabPolicy == TabStripPolicy.Always || (tabPolicy == TabStripPolicy.AsNeeded && VisibleSheetCount() > 1);
            int sbH = SystemInformation.HorizontalScrollBarHeight, sbW = SystemInformation.VerticalScrollBarWidth;
            bool tabsTop = g.ShowTabs && TabStripPlacement == TabStripPlacement.Top;
            if (tabsTop)
            {
                g.Tabs = new Rectangle(inner.X, inner.Y, inner.Width, sbH);
                inner = new Rectangle(inner.X, inner.Y + sbH, inner.Width, Math.Max(0, inner.Height - sbH));
            }
            g.Inner = inner;
            if (s == null) { g.Data = inner; return g; }
            g.RowStart = Prefix(s.RowAxis); g.ColStart = Prefix(s.ColumnAxis);
            g.Fr = FrozenRows(s); g.Fc = FrozenCols(s); g.Ft = Trailing(s);
            g.Top = Math.Min(TopOf(s), Math.Max(g.Fr, s.RowCount - g.Ft - 1));
            g.Left = Math.Min(LeftOf(s), Math.Max(g.Fc, s.ColumnCount - 1));
            g.Top = Math.Max(g.Top, g.Fr); g.Left = Math.Max(g.Left, g.Fc);
            g.RowHeaderW = s.RowHeader.Visible ? Sum(s.RowHead.ColumnAxis) : 0;
            g.ColHeaderH = s.ColumnHeader.Visible ? Sum(s.ColHead.RowAxis) : 0;
            g.FrozenW = (int)g.ColStart[g.Fc];
            g.FrozenH = (int)g.RowStart[g.Fr];
            g.TrailH = (int)(g.RowStart[s.RowCount] - g.RowStart[s.RowCount - g.Ft]);
            int scrollRowsH = (int)(g.RowStart[s.RowCount - g.Ft] - g.RowStart[g.Fr]);
            int scrollColsW = (int)(g.ColStart[s.ColumnCount] - g.ColStart[g.Fc]);
            bool showV = vPolicy == ScrollBarPolicy.Always, showH = hPolicy == ScrollBarPolicy.Always;
            for (int pass = 0; pass < 2; pass++)
            {
                int h = inner.Height - g.ColHeaderH - g.FrozenH - g.TrailH - (showH || (g.ShowTabs && !tabsTop) ? sbH : 0);
                int w = inner.Width - g.RowHeaderW - g.FrozenW - (showV ? sbW : 0);
                if (vPolicy == ScrollBarPolicy.AsNeeded) showV = scrollRowsH > h;
                if (hPolicy == ScrollBarPolicy.AsNeeded) showH = scrollColsW > w;
            }
            g.ShowV = showV; g.ShowH = showH;
            bool tabsBottom = g.ShowTabs && !tabsTop;
            int bottom = showH || tabsBottom ? sbH : 0;
            g.Data = new Rectangle(inner.X + g.RowHeaderW, inner.Y + g.ColHeaderH,
                Math.Max(0, inner.Width - g.RowHeaderW - (showV ? sbW : 0)), Math.Max(0, inner.Height - g.ColHeaderH - bottom));
            if (tabsBottom)
            {
                int tabsW = showH ? Math.Max(60, inner.Width * 2 / 5) : inner.Width - (showV ? sbW : 0);
                g.Tabs = new Rectangle(inner.X, inner.Bottom - sbH, tabsW, sbH);
            }
            return g;
        }

        void PlaceBars(Geo g)
        {
            syncingBars = true;
            try
            {
                var s = g.S;
                int sbH = SystemInformation.HorizontalScrollBarHeight, sbW = SystemInformation.VerticalScrollBarWidth;
                vbar.Visible = s != null && g.ShowV;
                hbar.Visible = s != null && g.ShowH;
                if (s == null) return;
                if (g.ShowV)
                {
                    bool bottomRow = g.ShowH || (g.ShowTabs && g.Tabs.Y > g.Inner.Y);
                    vbar.Bounds = new Rectangle(g.Inner.Right - sbW, g.Inner.Y, sbW, Math.Max(0, g.Inner.Height - (bottomRow ? sbH : 0)));
                    int count = Math.Max(1, s.RowCount - g.Fr - g.Ft);
                    int page = 0; float used = 0, avail = g.Data.Height - g.FrozenH - g.TrailH;
                    for (int r = g.Top; r < s.RowCount - g.Ft && used + s.RowAxis.Size(r) <= avail; r++) { used += s.RowAxis.Size(r); page++; }
                    vbar.Minimum = 0; vbar.Maximum = Math.Max(0, count - 1);
                    vbar.LargeChange = Math.Max(1, Math.Min(page, count)); vbar.SmallChange = 1;
                    vbar.Value = Math.Max(0, Math.Min(g.Top - g.Fr, vbar.Maximum));
                }
                if (g.ShowH)
                {
                    int x = g.ShowTabs && g.Tabs.Y > g.Inner.Y ? g.Tabs.Right : g.Inner.X;
                    hbar.Bounds = new Rectangle(x, g.Inner.Bottom - sbH, Math.Max(0, g.Inner.Right - (g.ShowV ? sbW : 0) - x), sbH);
                    int count = Math.Max(1, s.ColumnCount - g.Fc);
                    int page = 0; float used = 0, avail = g.Data.Width - g.FrozenW;
                    for (int c = g.Left; c < s.ColumnCount && used + s.ColumnAxis.Size(c) <= avail; c++) { used += s.ColumnAxis.Size(c); page++; }
                    hbar.Minimum = 0; hbar.Maximum = Math.Max(0, count - 1);
                    hbar.LargeChange = Math.Max(1, Math.Min(page, count)); hbar.SmallChange = 1;
                    hbar.Value = Math.Max(0, Math.Min(g.Left - g.Fc, hbar.Maximum));
                }
            }
            finally { syncingBars = false; }
        }

        // ================= painting =================
        protected override void OnPaint(PaintEventArgs e)
        {
            paintPending = false;
            ApplyLayout();
            var g = Geometry();
            var gr = e.Graphics;
            var s = g.S;
            using (var b = new SolidBrush(s?.GrayAreaBackColor ?? SystemColors.AppWorkspace)) gr.FillRectangle(b, ClientRectangle);
            if (s != null)
            {
                PaintData(gr, g);
                PaintColumnHeader(gr, g);
                PaintRowHeader(gr, g);
                if (g.RowHeaderW > 0 && g.ColHeaderH > 0)
                {
                    var corner = new Rectangle(g.Inner.X, g.Inner.Y, g.RowHeaderW, g.ColHeaderH);
                    using (var b = new SolidBrush(Or(s.SheetCornerStyle.backColor, SystemColors.Control))) gr.FillRectangle(b, corner);
                    HeaderEdge(gr, corner);
                }
            }
            if (g.ShowTabs) PaintTabs(gr, g);
            if (g.ShowH && g.ShowV)
                gr.FillRectangle(SystemBrushes.Control, g.Inner.Right - SystemInformation.VerticalScrollBarWidth,
                    g.Inner.Bottom - SystemInformation.HorizontalScrollBarHeight, SystemInformation.VerticalScrollBarWidth, SystemInformation.HorizontalScrollBarHeight);
            // Fixed3D and FixedSingle both give a one-pixel flat ControlDark line in this stub, so
            // no sunken 3D edge is drawn as on WinForms controls.
            if (borderStyle != System.Windows.Forms.BorderStyle.None)
                ControlPaint.DrawBorder(gr, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid);
            base.OnPaint(e);
        }

        static Color Or(Color? c, Color fallback) => c.HasValue && !c.Value.IsEmpty ? c.Value : fallback;

        /// <summary>The rows drawn in each band: frozen, scrolling from the top row, trailing.</summary>
        List<List<int>> RowGroups(Geo g)
        {
            var s = g.S;
            var frozen = new List<int>(); var scroll = new List<int>(); var trailing = new List<int>();
            for (int r = 0; r < g.Fr; r++) frozen.Add(r);
            int limit = g.Data.Bottom - g.TrailH;
            for (int r = g.Top; r < s.RowCount - g.Ft && g.RowY(r) < limit; r++) scroll.Add(r);
            for (int r = s.RowCount - g.Ft; r < s.RowCount; r++) trailing.Add(r);
            return new List<List<int>> { frozen, scroll, trailing };
        }

        List<List<int>> ColGroups(Geo g)
        {
            var s = g.S;
            var frozen = new List<int>(); var scroll = new List<int>();
            for (int c = 0; c < g.Fc; c++) frozen.Add(c);
            for (int c = g.Left; c < s.ColumnCount && g.ColX(c) < g.Data.Right; c++) scroll.Add(c);
            return new List<List<int>> { frozen, scroll };
        }

        IEnumerable<int> VisibleRows(Geo g) { foreach (var l in RowGroups(g)) foreach (int r in l) yield return r; }
        IEnumerable<int> VisibleCols(Geo g) { foreach (var l in ColGroups(g)) foreach (int c in l) yield return c; }

        /// <summary>For areas with spans: each covered cell mapped to the cell whose span covers it.</summary>
        static Dictionary<long, long> Covered(CellArea a)
        {
            var map = new Dictionary<long, long>();
            if (!a.HasSpans) return map;
            for (int r = 0; r < a.Store.Rows.Count; r++)
            {
                var row = a.Store.Rows[r];
                if (row == null) continue;
                foreach (var kv in row)
                {
                    var d = kv.Value;
                    if (d.RowSpan <= 1 && d.ColumnSpan <= 1) continue;
                    for (int rr = r; rr < r + d.RowSpan; rr++)
                        for (int cc = kv.Key; cc < kv.Key + d.ColumnSpan; cc++)
                            if (rr != r || cc != kv.Key) map[Key(rr, cc)] = Key(r, kv.Key);
                }
            }
            return map;
        }

        static long Key(int r, int c) => ((long)r << 32) | (uint)c;

        void PaintData(Graphics gr, Geo g)
        {
            var s = g.S;
            var covered = Covered(s.Data);
            var state = gr.Save();
            foreach (var rows in RowGroups(g))
                foreach (var cols in ColGroups(g))
                {
                    if (rows.Count == 0 || cols.Count == 0) continue;
                    var band = g.RowBand(rows[0]); var cb = g.ColBand(cols[0]);
                    var clip = Rectangle.Intersect(new Rectangle(cb.X, band.Y, cb.Width, band.Height), g.Data);
                    if (clip.Width <= 0 || clip.Height <= 0) continue;
                    gr.SetClip(clip);
                    var drawn = new HashSet<long>();
                    foreach (int r in rows)
                        foreach (int c in cols)
                        {
                            int ar = r, ac = c;
                            if (covered.TryGetValue(Key(r, c), out long anchor)) { ar = (int)(anchor >> 32); ac = (int)(anchor & 0xffffffff); }
                            if (!drawn.Add(Key(ar, ac))) continue;
                            PaintCell(gr, s, s.Data, ar, ac, g.CellRect(s.Data, ar, ac), false);
                        }
                }
            gr.Restore(state);
            // Active cell frame.
            if (!s.RowSelecting && s.RowCount > 0 && s.ColumnCount > 0 && s.ActiveRowIndex < s.RowCount && s.ActiveColumnIndex < s.ColumnCount)
            {
                s.Data.SpanAnchor(s.ActiveRowIndex, s.ActiveColumnIndex, out int ar, out int ac);
                var rect = g.CellRect(s.Data, ar, ac);
                var band = g.RowBand(ar);
                var cb = g.ColBand(ac);
                var clip = Rectangle.Intersect(new Rectangle(cb.X, band.Y, cb.Width, band.Height), g.Data);
                if (clip.Width > 0 && clip.Height > 0)
                {
                    gr.SetClip(clip);
                    using (var pen = new Pen(Focused || editing ? Color.Black : Color.Gray, 2))
                        gr.DrawRectangle(pen, rect.X + 1, rect.Y + 1, rect.Width - 2, rect.Height - 2);
                    gr.ResetClip();
                }
            }
        }

        bool IsSelected(SheetView s, int r, int c)
        {
            if (s.RowSelecting)
                return s.Selection.ContainsRow(r) || (s.OperationMode == OperationMode.RowMode && r == s.ActiveRowIndex);
            return s.Selection.Contains(r, c) && !(r == s.ActiveRowIndex && c == s.ActiveColumnIndex);
        }

        void PaintCell(Graphics gr, SheetView s, CellArea a, int r, int c, Rectangle rect, bool header)
        {
            // A hidden row or column has no room: its text is not drawn over its neighbour.
            if (rect.Width <= 0 || rect.Height <= 0) return;
            Color back = a.Resolve(r, c, st => st.backColor, Color.Empty);
            if (back.IsEmpty) back = header ? SystemColors.Control : Color.White;
            using (var b = new SolidBrush(back)) gr.FillRectangle(b, rect);
            bool selected = !header && IsSelected(s, r, c);
            if (selected)
            {
                var sel = s.SelectionBackColor.IsEmpty ? Color.FromArgb(90, 51, 153, 255) : s.SelectionBackColor;
                if (sel.A == 255) sel = Color.FromArgb(110, sel);
                using (var b = new SolidBrush(sel)) gr.FillRectangle(b, rect);
            }
            var type = a.TypeAt(r, c);
            var d = a.Data(r, c, false);
            string text = header ? HeaderText(s, a, r, c) : type.Format(d?.Value, d?.ParseFormatInfo, d?.ParseFormatString);
            Color fore = a.Resolve(r, c, st => st.foreColor, Color.Empty);
            if (selected && !s.SelectionForeColor.IsEmpty) fore = s.SelectionForeColor;
            if (fore.IsEmpty) fore = SystemColors.ControlText;
            var font = a.ResolveRef(r, c, st => st.font) ?? Font;
            var h = a.Resolve(r, c, st => st.hAlign, header ? CellHorizontalAlignment.Center : CellHorizontalAlignment.General);
            var v = a.Resolve(r, c, st => st.vAlign, CellVerticalAlignment.Center);
            if (v == CellVerticalAlignment.General) v = CellVerticalAlignment.Center;
            if (header && h == CellHorizontalAlignment.General) h = CellHorizontalAlignment.Center;
            if (editing && !header && a == editSheet?.Data && r == editRow && c == editCol) text = "";
            type.Paint(gr, rect, d?.Value, text, fore, font, h, v);
            if (header)
            {
                HeaderEdge(gr, rect);
                return;
            }
            GridLines(gr, s, rect);
        }

        static void GridLines(Graphics gr, SheetView s, Rectangle rect)
        {
            var hl = s.HorizontalGridLine; var vl = s.VerticalGridLine;
            if (hl != null && hl.Type != GridLineType.None)
                using (var p = new Pen(hl.Color)) gr.DrawLine(p, rect.X, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1);
            if (vl != null && vl.Type != GridLineType.None)
                using (var p = new Pen(vl.Color)) gr.DrawLine(p, rect.Right - 1, rect.Y, rect.Right - 1, rect.Bottom - 1);
        }

        static void HeaderEdge(Graphics gr, Rectangle rect)
        {
            gr.DrawLine(SystemPens.ControlLightLight, rect.X, rect.Y, rect.Right - 1, rect.Y);
            gr.DrawLine(SystemPens.ControlLightLight, rect.X, rect.Y, rect.X, rect.Bottom - 1);
            gr.DrawLine(SystemPens.ControlDark, rect.X, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1);
            gr.DrawLine(SystemPens.ControlDark, rect.Right - 1, rect.Y, rect.Right - 1, rect.Bottom - 1);
        }

        static string Letters(int n)
        {
            string t = "";
            for (n++; n > 0; n = (n - 1) / 26) t = (char)('A' + (n - 1) % 26) + t;
            return t;
        }

        internal static string HeaderText(SheetView s, CellArea a, int r, int c)
        {
            var d = a.Data(r, c, false);
            if (d?.Value != null) return a.TypeAt(r, c).Format(d.Value, d.ParseFormatInfo, d.ParseFormatString);
            if (a == s.ColHead)
            {
                int at = s.ColumnHeader.AutoTextIndex < 0 ? a.RowCount - 1 : s.ColumnHeader.AutoTextIndex;
                if (r != at) return "";
                switch (s.ColumnHeader.AutoText)
                {
                    case HeaderAutoText.Letters: return s.ReferenceStyle == Model.ReferenceStyle.R1C1 ? (c + 1).ToString() : Letters(c);
                    case HeaderAutoText.Numbers: return (c + 1).ToString();
                    default: return "";
                }
            }
            if (a == s.RowHead)
            {
                int at = s.RowHeader.AutoTextIndex < 0 ? a.ColumnCount - 1 : s.RowHeader.AutoTextIndex;
                if (c != at) return "";
                switch (s.RowHeader.AutoText)
                {
                    case HeaderAutoText.Letters: return Letters(r);
                    case HeaderAutoText.Numbers: return (r + 1).ToString();
                    default: return "";
                }
            }
            return "";
        }

        void PaintColumnHeader(Graphics gr, Geo g)
        {
            if (g.ColHeaderH <= 0) return;
            var s = g.S; var a = s.ColHead;
            var covered = Covered(a);
            var hp = Prefix(a.RowAxis);
            var state = gr.Save();
            foreach (var cols in ColGroups(g))
            {
                if (cols.Count == 0) continue;
                var cb = g.ColBand(cols[0]);
                gr.SetClip(new Rectangle(cb.X, g.Inner.Y, cb.Width, g.ColHeaderH));
                var drawn = new HashSet<long>();
                foreach (int c in cols)
                    for (int r = 0; r < a.RowCount; r++)
                    {
                        int ar = r, ac = c;
                        if (covered.TryGetValue(Key(r, c), out long an)) { ar = (int)(an >> 32); ac = (int)(an & 0xffffffff); }
                        if (!drawn.Add(Key(ar, ac))) continue;
                        var d = a.Data(ar, ac, false);
                        var rect = new Rectangle(g.ColX(ac), g.Inner.Y + (int)hp[ar], g.ColW(ac, d?.ColumnSpan ?? 1),
                            (int)(hp[Math.Min(a.RowCount, ar + (d?.RowSpan ?? 1))] - hp[ar]));
                        PaintCell(gr, s, a, ar, ac, rect, true);
                    }
            }
            gr.Restore(state);
        }

        void PaintRowHeader(Graphics gr, Geo g)
        {
            if (g.RowHeaderW <= 0) return;
            var s = g.S; var a = s.RowHead;
            var wp = Prefix(a.ColumnAxis);
            var covered = Covered(a);
            var state = gr.Save();
            foreach (var rows in RowGroups(g))
            {
                if (rows.Count == 0) continue;
                var band = g.RowBand(rows[0]);
                gr.SetClip(new Rectangle(g.Inner.X, band.Y, g.RowHeaderW, band.Height));
                var drawn = new HashSet<long>();
                foreach (int r in rows)
                    for (int c = 0; c < a.ColumnCount; c++)
                    {
                        int ar = r, ac = c;
                        if (covered.TryGetValue(Key(r, c), out long an)) { ar = (int)(an >> 32); ac = (int)(an & 0xffffffff); }
                        if (!drawn.Add(Key(ar, ac))) continue;
                        var d = a.Data(ar, ac, false);
                        var rect = new Rectangle(g.Inner.X + (int)wp[ac], g.RowY(ar),
                            (int)(wp[Math.Min(a.ColumnCount, ac + (d?.ColumnSpan ?? 1))] - wp[ac]), g.RowH(ar, d?.RowSpan ?? 1));
                        PaintCell(gr, s, a, ar, ac, rect, true);
                    }
            }
            gr.Restore(state);
        }

        List<KeyValuePair<int, Rectangle>> TabRects(Graphics gr, Geo g)
        {
            var list = new List<KeyValuePair<int, Rectangle>>();
            int x = g.Tabs.X + 2;
            for (int i = 0; i < Sheets.Count; i++)
            {
                var s = Sheets[i];
                if (!s.Visible && i != activeSheetIndex) continue;
                var font = (i == activeSheetIndex ? TabStrip.ActiveSheetTab.Font : TabStrip.DefaultSheetTab.Font) ?? Font;
                int w = TextRenderer.MeasureText(gr, s.SheetName ?? "", font).Width + 16;
                list.Add(new KeyValuePair<int, Rectangle>(i, new Rectangle(x, g.Tabs.Y, w, g.Tabs.Height - 1)));
                x += w;
            }
            return list;
        }

        void PaintTabs(Graphics gr, Geo g)
        {
            gr.FillRectangle(SystemBrushes.Control, g.Tabs);
            var state = gr.Save();
            gr.SetClip(g.Tabs);
            foreach (var kv in TabRects(gr, g))
            {
                bool active = kv.Key == activeSheetIndex;
                var tab = active ? TabStrip.ActiveSheetTab : TabStrip.DefaultSheetTab;
                var rect = kv.Value;
                using (var b = new SolidBrush(tab.BackColor)) gr.FillRectangle(b, rect);
                gr.DrawRectangle(SystemPens.ControlDark, rect);
                TextRenderer.DrawText(gr, Sheets[kv.Key].SheetName ?? "", tab.Font ?? Font, rect, tab.ForeColor,
                    TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPrefix);
            }
            gr.Restore(state);
        }

        // ================= hit testing =================
        enum HitKind { None, Cell, ColumnHeader, RowHeader, Corner, Tab, ColumnResize, RowResize }

        struct Hit { public HitKind Kind; public int Row, Column, Tab; }

        Hit HitTest(Point p)
        {
            var hit = new Hit { Kind = HitKind.None, Row = -1, Column = -1, Tab = -1 };
            var g = Geometry();
            var s = g.S;
            if (g.ShowTabs && g.Tabs.Contains(p))
            {
                using (var gr = CreateGraphics())
                    foreach (var kv in TabRects(gr, g)) if (kv.Value.Contains(p)) { hit.Kind = HitKind.Tab; hit.Tab = kv.Key; }
                return hit;
            }
            if (s == null) return hit;
            int col = -1, row = -1;
            if (p.X >= g.Data.X && p.X < g.Data.Right)
                foreach (int c in VisibleCols(g))
                {
                    int x = g.ColX(c), w = g.ColW(c);
                    var cb = g.ColBand(c);
                    if (p.X >= Math.Max(x, cb.X) && p.X < Math.Min(x + w, cb.Right)) { col = c; break; }
                }
            if (p.Y >= g.Data.Y && p.Y < g.Data.Bottom)
                foreach (int r in VisibleRows(g))
                {
                    int y = g.RowY(r), h = g.RowH(r);
                    var band = g.RowBand(r);
                    if (p.Y >= Math.Max(y, band.Y) && p.Y < Math.Min(y + h, band.Bottom)) { row = r; break; }
                }
            bool inColHeader = p.Y >= g.Inner.Y && p.Y < g.Inner.Y + g.ColHeaderH;
            bool inRowHeader = p.X >= g.Inner.X && p.X < g.Inner.X + g.RowHeaderW;
            if (inColHeader && p.X >= g.Data.X)
            {
                foreach (int c in VisibleCols(g))
                {
                    int right = g.ColX(c) + g.ColW(c);
                    if (Math.Abs(p.X - right) <= 3 && s.ColumnAxis.Visible(c) && new Column(s.Data, c, c, false).Resizable)
                    { hit.Kind = HitKind.ColumnResize; hit.Column = c; return hit; }
                }
                hit.Kind = col >= 0 ? HitKind.ColumnHeader : HitKind.None; hit.Column = col;
                return hit;
            }
            if (inRowHeader && p.Y >= g.Data.Y)
            {
                foreach (int r in VisibleRows(g))
                {
                    int bottom = g.RowY(r) + g.RowH(r);
                    if (Math.Abs(p.Y - bottom) <= 2 && s.RowAxis.Visible(r) && new Row(s.Data, r, r, false).Resizable)
                    { hit.Kind = HitKind.RowResize; hit.Row = r; return hit; }
                }
                hit.Kind = row >= 0 ? HitKind.RowHeader : HitKind.None; hit.Row = row;
                return hit;
            }
            if (inColHeader && inRowHeader) { hit.Kind = HitKind.Corner; return hit; }
            if (row >= 0 && col >= 0)
            {
                s.Data.SpanAnchor(row, col, out int ar, out int ac);
                hit.Kind = HitKind.Cell; hit.Row = ar; hit.Column = ac;
            }
            return hit;
        }

        // ================= mouse =================
        enum Drag { None, Cells, Rows, ColumnSize, RowSize }
        Drag drag;
        int dragIndex, dragStart, dragOrigSize, anchorRow, anchorCol;

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // MouseDown handlers run before the grid takes focus (and raises Enter).
            base.OnMouseDown(e);
            if (CanFocus && !Focused && !editor.Focused) Focus();
            // The second press of a double click selects nothing again (a multi-select row stays picked).
            if (e.Clicks > 1) return;
            var s = ActiveSheet;
            var hit = HitTest(e.Location);
            if (hit.Kind == HitKind.Tab) { ActiveSheetIndex = hit.Tab; return; }
            if (s == null) return;
            if (editing) EndEdit(true);
            switch (hit.Kind)
            {
                case HitKind.ColumnResize:
                    drag = Drag.ColumnSize; dragIndex = hit.Column; dragStart = e.X; dragOrigSize = (int)s.ColumnAxis.Size(hit.Column);
                    return;
                case HitKind.RowResize:
                    drag = Drag.RowSize; dragIndex = hit.Row; dragStart = e.Y; dragOrigSize = (int)s.RowAxis.Size(hit.Row);
                    return;
                case HitKind.ColumnHeader:
                    {
                        if (e.Button != MouseButtons.Left) return;
                        if (s.OperationMode == OperationMode.Normal && (SelectionBlockOptions & SelectionBlockOptions.Columns) != 0 && s.RowCount > 0)
                        {
                            if (MoveActive(s, Math.Max(0, s.ActiveRowIndex), hit.Column))
                                s.Selection.SetSelection(-1, hit.Column, -1, 1);
                        }
                        return;
                    }
                case HitKind.RowHeader:
                    {
                        if (e.Button != MouseButtons.Left) return;
                        if (s.RowSelecting) { ClickRow(s, hit.Row, s.ActiveColumnIndex); drag = Drag.Rows; anchorRow = hit.Row; }
                        else if ((SelectionBlockOptions & SelectionBlockOptions.Rows) != 0 && MoveActive(s, hit.Row, s.ActiveColumnIndex))
                        {
                            s.Selection.SetSelection(hit.Row, -1, 1, -1);
                            drag = Drag.Rows; anchorRow = hit.Row;
                        }
                        return;
                    }
                case HitKind.Cell:
                    {
                        if (e.Button != MouseButtons.Left) return;
                        if (s.RowSelecting) { ClickRow(s, hit.Row, hit.Column); drag = Drag.Rows; anchorRow = hit.Row; return; }
                        bool shift = (ModifierKeys & Keys.Shift) != 0;
                        if (shift && (SelectionBlockOptions & SelectionBlockOptions.Cells) != 0)
                        {
                            s.Selection.SetSelection(Math.Min(anchorRow, hit.Row), Math.Min(anchorCol, hit.Column),
                                Math.Abs(anchorRow - hit.Row) + 1, Math.Abs(anchorCol - hit.Column) + 1);
                            return;
                        }
                        if (!MoveActive(s, hit.Row, hit.Column)) return;
                        s.Selection.ClearSelection();
                        anchorRow = hit.Row; anchorCol = hit.Column;
                        drag = Drag.Cells;
                        var type = s.Data.TypeAt(hit.Row, hit.Column);
                        if (type.Kind == EditKind.Toggle && CanEdit(s, hit.Row, hit.Column)) Toggle(s, hit.Row, hit.Column);
                        return;
                    }
            }
        }

        /// <summary>A click on a row in a row-selecting mode: move there and select as the mode says.</summary>
        void ClickRow(SheetView s, int row, int column)
        {
            bool ctrl = (ModifierKeys & Keys.Control) != 0, shift = (ModifierKeys & Keys.Shift) != 0;
            int prev = s.ActiveRowIndex;
            if (!MoveActive(s, row, Math.Max(0, column))) return;
            switch (s.OperationMode)
            {
                case OperationMode.MultiSelect:
                    if (s.Selection.ContainsRow(row)) s.Selection.RemoveRow(row); else s.Selection.AddSelection(row, -1, 1, -1);
                    break;
                case OperationMode.ExtendedSelect:
                    if (ctrl) { if (s.Selection.ContainsRow(row)) s.Selection.RemoveRow(row); else s.Selection.AddSelection(row, -1, 1, -1); }
                    else if (shift) s.Selection.SetSelection(Math.Min(prev, row), -1, Math.Abs(prev - row) + 1, -1);
                    else s.Selection.SetSelection(row, -1, 1, -1);
                    break;
                default:
                    s.Selection.SetSelection(row, -1, 1, -1);
                    break;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var s = ActiveSheet;
            if (s == null) return;
            switch (drag)
            {
                case Drag.ColumnSize:
                    s.ColumnAxis.Get(dragIndex, true).Size = Math.Max(0, dragOrigSize + e.X - dragStart);
                    RefreshLayout();
                    return;
                case Drag.RowSize:
                    s.RowAxis.Get(dragIndex, true).Size = Math.Max(0, dragOrigSize + e.Y - dragStart);
                    RefreshLayout();
                    return;
                case Drag.Cells:
                    if ((SelectionBlockOptions & SelectionBlockOptions.Cells) != 0 && e.Button == MouseButtons.Left)
                    {
                        var h = HitTest(e.Location);
                        if (h.Kind == HitKind.Cell && (h.Row != anchorRow || h.Column != anchorCol))
                            s.Selection.SetSelection(Math.Min(anchorRow, h.Row), Math.Min(anchorCol, h.Column),
                                Math.Abs(anchorRow - h.Row) + 1, Math.Abs(anchorCol - h.Column) + 1);
                    }
                    return;
                case Drag.Rows:
                    if (e.Button == MouseButtons.Left && (s.OperationMode == OperationMode.ExtendedSelect || (!s.RowSelecting && s.OperationMode == OperationMode.Normal)))
                    {
                        var h = HitTest(e.Location);
                        if ((h.Kind == HitKind.Cell || h.Kind == HitKind.RowHeader) && h.Row >= 0)
                            s.Selection.SetSelection(Math.Min(anchorRow, h.Row), -1, Math.Abs(anchorRow - h.Row) + 1, -1);
                    }
                    return;
            }
            var hit = HitTest(e.Location);
            Cursor = hit.Kind == HitKind.ColumnResize ? Cursors.VSplit : hit.Kind == HitKind.RowResize ? Cursors.HSplit : Cursors.Default;
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            var d = drag;
            drag = Drag.None;
            var s = ActiveSheet;
            if (s == null) return;
            if (d == Drag.ColumnSize)
            {
                s.OnLinesChanged();
                ColumnWidthChanged?.Invoke(this, new ColumnWidthChangedEventArgs(new[] { new ColumnWidthChangeExtents(dragIndex, dragIndex) }));
            }
            else if (d == Drag.RowSize)
            {
                s.OnLinesChanged();
                RowHeightChanged?.Invoke(this, new RowHeightChangedEventArgs());
            }
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            var s = ActiveSheet;
            var hit = HitTest(e.Location);
            // Raised only for data cells in this stub. Spread also raises CellDoubleClick for
            // header cells, with ColumnHeader or RowHeader set.
            if (s == null || hit.Kind != HitKind.Cell) return;
            CellDoubleClick?.Invoke(this, new CellClickEventArgs(hit.Row, hit.Column));
            if (e.Button != MouseButtons.Left) return;
            if (s.ActiveRowIndex == hit.Row && s.ActiveColumnIndex == hit.Column && s.Data.TypeAt(hit.Row, hit.Column).Kind == EditKind.Text)
                StartEdit(null);
        }

        protected override void OnMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
            var s = ActiveSheet;
            if (s == null) return;
            int lines = Math.Max(1, SystemInformation.MouseWheelScrollLines);
            // Scrolls by the system's wheel line count whatever keys are held.
            SetTop(s, TopOf(s) - Math.Sign(e.Delta) * lines);
        }

        // ================= keyboard =================
        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Up: case Keys.Down: case Keys.Left: case Keys.Right: case Keys.Tab: case Keys.Enter:
                case Keys.Escape: case Keys.PageUp: case Keys.PageDown: case Keys.Home: case Keys.End:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            var s = ActiveSheet;
            if (s == null) return;
            if (e.KeyCode == Keys.Space && e.Modifiers == Keys.None)
            {
                if (s.OperationMode == OperationMode.MultiSelect || s.OperationMode == OperationMode.ExtendedSelect)
                {
                    int r = s.ActiveRowIndex;
                    if (s.Selection.ContainsRow(r)) s.Selection.RemoveRow(r); else s.Selection.AddSelection(r, -1, 1, -1);
                    e.Handled = true; return;
                }
                if (s.Data.TypeAt(s.ActiveRowIndex, s.ActiveColumnIndex).Kind == EditKind.Toggle && CanEdit(s, s.ActiveRowIndex, s.ActiveColumnIndex))
                {
                    Toggle(s, s.ActiveRowIndex, s.ActiveColumnIndex);
                    e.Handled = true; e.SuppressKeyPress = true; return;
                }
            }
            var action = inputMaps[InputMapMode.WhenFocused].Get(new Keystroke(e.KeyCode, e.Modifiers));
            if (action != null && action != SpreadActions.None)
            {
                bool extend = e.Shift && !s.RowSelecting && (SelectionBlockOptions & SelectionBlockOptions.Cells) != 0
                              && (e.KeyCode == Keys.Up || e.KeyCode == Keys.Down || e.KeyCode == Keys.Left || e.KeyCode == Keys.Right);
                if (Perform(action)) e.Handled = true;
                if (extend)
                    s.Selection.SetSelection(Math.Min(anchorRow, s.ActiveRowIndex), Math.Min(anchorCol, s.ActiveColumnIndex),
                        Math.Abs(anchorRow - s.ActiveRowIndex) + 1, Math.Abs(anchorCol - s.ActiveColumnIndex) + 1);
                else if (e.Handled && !s.RowSelecting) { anchorRow = s.ActiveRowIndex; anchorCol = s.ActiveColumnIndex; }
            }
            else if (e.KeyCode == Keys.Shift || e.KeyCode == Keys.ShiftKey) { }
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            base.OnKeyPress(e);
            if (e.Handled || editing || char.IsControl(e.KeyChar) || e.KeyChar == ' ' && IsToggleActive()) return;
            var s = ActiveSheet;
            if (s == null || s.Data.TypeAt(s.ActiveRowIndex, s.ActiveColumnIndex).Kind != EditKind.Text) return;
            if (StartEdit(e.KeyChar.ToString())) e.Handled = true;
        }

        bool IsToggleActive()
        {
            var s = ActiveSheet;
            return s != null && s.Data.TypeAt(s.ActiveRowIndex, s.ActiveColumnIndex).Kind == EditKind.Toggle;
        }

        /// <summary>Runs a key's action; false when it does nothing here.</summary>
        internal bool Perform(object action)
        {
            var s = ActiveSheet;
            if (s == null || s.RowCount == 0 || s.ColumnCount == 0) return false;
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            if (action == SpreadActions.CancelEditing) { if (!editing) return false; EndEdit(false); return true; }
            if (action == SpreadActions.StartEditing) return StartEdit(null);
            if (action == SpreadActions.MoveToNextRow) r = NextRow(s, r, +1);
            else if (action == SpreadActions.MoveToPreviousRow) r = NextRow(s, r, -1);
            else if (action == SpreadActions.MoveToNextColumn) c = NextCol(s, c, +1);
            else if (action == SpreadActions.MoveToPreviousColumn) c = NextCol(s, c, -1);
            else if (action == SpreadActions.MoveToFirstColumn) c = NextCol(s, -1, +1);
            else if (action == SpreadActions.MoveToLastColumn) c = NextCol(s, s.ColumnCount, -1);
            else if (action == SpreadActions.MoveToFirstCell) { r = NextRow(s, -1, +1); c = NextCol(s, -1, +1); }
            else if (action == SpreadActions.MoveToLastCell) { r = NextRow(s, s.RowCount, -1); c = NextCol(s, s.ColumnCount, -1); }
            else if (action == SpreadActions.MoveToNextPageOfRows || action == SpreadActions.MoveToPreviousPageOfRows)
            {
                int step = Math.Max(1, vbar.LargeChange) * (action == SpreadActions.MoveToNextPageOfRows ? 1 : -1);
                r = Math.Max(0, Math.Min(s.RowCount - 1, r + step));
                if (!s.RowAxis.Visible(r)) r = NextRow(s, r, step > 0 ? 1 : -1);
            }
            else if (action == SpreadActions.MoveToNextColumnWrap || action == SpreadActions.MoveToPreviousColumnWrap)
            {
                int dir = action == SpreadActions.MoveToNextColumnWrap ? 1 : -1;
                int nc = NextCol(s, c, dir);
                if (nc == c)
                {
                    int nr = NextRow(s, r, dir);
                    if (nr != r) { r = nr; nc = NextCol(s, dir > 0 ? -1 : s.ColumnCount, dir); }
                }
                c = nc;
            }
            else return false;
            if (r == s.ActiveRowIndex && c == s.ActiveColumnIndex) return true;
            if (editing) EndEdit(true);
            if (MoveActive(s, r, c) && s.RowSelecting && s.OperationMode != OperationMode.MultiSelect && s.OperationMode != OperationMode.ExtendedSelect)
                s.Selection.SetSelection(r, -1, 1, -1);
            return true;
        }

        static int NextRow(SheetView s, int r, int dir)
        {
            for (int i = r + dir; i >= 0 && i < s.RowCount; i += dir) if (s.RowAxis.Visible(i)) return i;
            return Math.Max(0, Math.Min(r, s.RowCount - 1));
        }

        static int NextCol(SheetView s, int c, int dir)
        {
            for (int i = c + dir; i >= 0 && i < s.ColumnCount; i += dir) if (s.ColumnAxis.Visible(i)) return i;
            return Math.Max(0, Math.Min(c, s.ColumnCount - 1));
        }

        /// <summary>Moves the active cell as the user does: LeaveCell (which may cancel), then EnterCell.</summary>
        bool MoveActive(SheetView s, int r, int c)
        {
            int or = s.ActiveRowIndex, oc = s.ActiveColumnIndex;
            if (r == or && c == oc) { ShowCellOf(s, r, c); return true; }
            if (editing) EndEdit(true);
            var leave = new LeaveCellEventArgs(or, oc, r, c);
            LeaveCell?.Invoke(this, leave);
            if (leave.Cancel) return false;
            s.SetActiveQuiet(r, c);
            ShowCellOf(s, r, c);
            RequestPaint();
            EnterCell?.Invoke(this, new EnterCellEventArgs(r, c));
            return true;
        }

        void ShowCellOf(SheetView s, int r, int c) { ShowRow(s, r, VerticalPosition.Nearest); ShowColumn(s, c, HorizontalPosition.Nearest); }

        void Toggle(SheetView s, int r, int c)
        {
            var cell = s.Data.Data(r, c, true);
            cell.Value = !CheckBoxCellType.IsChecked(cell.Value);
            RequestPaint();
            ButtonClicked?.Invoke(this, new EditorNotifyEventArgs(r, c));
        }

        // ================= editing =================
        internal bool editing;
        
        int editRow, editCol;
        SheetView editSheet;

        bool CanEdit(SheetView s, int r, int c)
        {
            if (s == null || r < 0 || c < 0 || r >= s.RowCount || c >= s.ColumnCount) return false;
            if (s.OperationMode != OperationMode.Normal && s.OperationMode != OperationMode.RowMode) return false;
            return !(s.Protect && s.Data.LockedAt(r, c));
        }

        bool StartEdit(string typed)
        {
            var s = ActiveSheet;
            if (s == null || editing) return editing;
            int r = s.ActiveRowIndex, c = s.ActiveColumnIndex;
            if (!CanEdit(s, r, c)) return false;
            var type = s.Data.TypeAt(r, c);
            if (type.Kind != EditKind.Text) return false;
            ShowCellOf(s, r, c);
            var d = s.Data.Data(r, c, false);
            editing = true; editSheet = s; editRow = r; editCol = c;
            editor.Multiline = type.IsMultiline;
            editor.MaxLength = type.EditMaxLength > 0 ? type.EditMaxLength : 32767;
            editor.Font = s.Data.ResolveRef(r, c, st => st.font) ?? Font;
            var back = s.Data.Resolve(r, c, st => st.backColor, Color.Empty);
            editor.BackColor = back.IsEmpty ? Color.White : back;
            var h = s.Data.Resolve(r, c, st => st.hAlign, CellHorizontalAlignment.General);
            if (h == CellHorizontalAlignment.General) h = type.GeneralAlignment(d?.Value);
            editor.TextAlign = h == CellHorizontalAlignment.Right ? HorizontalAlignment.Right : h == CellHorizontalAlignment.Center ? HorizontalAlignment.Center : HorizontalAlignment.Left;
            editor.Text = typed ?? type.EditText(d?.Value, d?.ParseFormatInfo, d?.ParseFormatString);
            PlaceEditor(Geometry());
            editor.Visible = true;
            editor.Focus();
            if (typed != null) editor.Select(editor.TextLength, 0); else editor.SelectAll();
            RequestPaint();
            return true;
        }

        void PlaceEditor(Geo g)
        {
            if (!editing || editSheet != g.S) return;
            var rect = g.CellRect(editSheet.Data, editRow, editCol);
            rect = Rectangle.Intersect(new Rectangle(rect.X + 1, rect.Y + 1, Math.Max(1, rect.Width - 2), Math.Max(1, rect.Height - 2)), g.Data);
            editor.Bounds = rect;
        }

        internal void EndEdit(bool commit)
        {
            if (!editing) return;
            var s = editSheet;
            editing = false;
            bool hadFocus = editor.Focused;
            if (commit && s != null && editRow < s.RowCount && editCol < s.ColumnCount)
            {
                var type = s.Data.TypeAt(editRow, editCol);
                var d = s.Data.Data(editRow, editCol, true);
                var old = d.Value;
                string oldText = type.EditText(old, d.ParseFormatInfo, d.ParseFormatString);
                if (editor.Text != oldText) d.Value = type.Parse(editor.Text);
            }
            editor.Visible = false;
            editSheet = null;
            if (hadFocus) Focus();
            RequestPaint();
        }

        internal void OnKeyDownFromEditor(KeyEventArgs e) => base.OnKeyDown(e);
    }
}

namespace FarPoint.Win.Spread.ControlEditors
{
    /// <summary>The text box that edits a cell of the grid; navigation keys go back to the grid.</summary>
    public class GeneralEditor : TextBox
    {
        readonly FpSpread owner;
        internal GeneralEditor(FpSpread owner) { this.owner = owner; }

        protected override bool IsInputKey(Keys keyData)
        {
            switch (keyData & Keys.KeyCode)
            {
                case Keys.Tab: case Keys.Enter: case Keys.Escape: case Keys.Up: case Keys.Down: case Keys.PageUp: case Keys.PageDown:
                    return true;
            }
            return base.IsInputKey(keyData);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.Handled) return;
            var action = owner.inputMaps[InputMapMode.WhenAncestorOfFocused].Get(new Keystroke(e.KeyCode, e.Modifiers));
            if (action == null || action == SpreadActions.None) return;
            if (Multiline && e.KeyCode == Keys.Enter && e.Modifiers == Keys.Alt) return;
            // The grid's KeyDown handlers see the key first, as they do when the grid has focus.
            var copy = new KeyEventArgs(e.KeyData);
            owner.OnKeyDownFromEditor(copy);
            if (copy.Handled) { e.Handled = true; e.SuppressKeyPress = true; return; }
            if (owner.Perform(action)) { e.Handled = true; e.SuppressKeyPress = true; }
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            if (owner.editing && !owner.ContainsFocus) owner.EndEdit(true);
        }
    }
}
