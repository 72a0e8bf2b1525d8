// Stand-in for the chart control of System.Windows.Forms.DataVisualization.Charting. Mono ships that
// assembly with its members unimplemented (adding a chart area throws), and no package serves a
// working one for .NET Framework, so this library (Charting.dll) takes its place under the same
// namespace. Written from its callers (the sales analysis screen, LU41): a Chart bound to a table
// through DataSource and each series' XValueMember/YValueMembers, drawn plainly with GDI+ as
// columns (with a value axis and the category labels) or as a pie (with its point labels), with
// titles, a legend and the tooltip event on the data points. Looks (skins, 3D, emboss) are kept as
// settings and not drawn.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Point, Line, Column, Bar, Pie }

    public enum MarkerStyle { None, Square, Circle, Diamond, Triangle, Cross }

    public enum BorderSkinStyle { None, Emboss, Raised, Sunken }

    public enum ChartElementType { Nothing, Title, PlottingArea, Axis, DataPoint, LegendArea, LegendItem }

    public enum Docking { Top, Right, Bottom, Left }

    /// <summary>A collection of named chart elements (series, areas, legends, titles).</summary>
    public class ChartNamedElementCollection<T> : IEnumerable<T> where T : ChartNamedElement
    {
        internal readonly List<T> items = new List<T>();
        internal Action changed = () => { };

        public int Count => items.Count;
        public T this[int index] => items[index];
        public T this[string name] => items.FirstOrDefault(i => i.Name == name) ?? throw new ArgumentException("'" + name + "' がコレクションにありません。");

        public void Add(T item)
        {
            items.Add(item);
            changed();
        }

        public void Clear()
        {
            items.Clear();
            changed();
        }

        public IEnumerator<T> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public abstract class ChartNamedElement
    {
        public string Name { get; set; } = "";
    }

    public class SeriesCollection : ChartNamedElementCollection<Series>
    {
        public Series Add(string name)
        {
            var s = new Series(name);
            Add(s);
            return s;
        }
    }

    public class TitleCollection : ChartNamedElementCollection<Title>
    {
        public Title Add(string name)
        {
            var t = new Title { Name = name };
            Add(t);
            return t;
        }
    }

    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea> { }

    public class LegendCollection : ChartNamedElementCollection<Legend> { }

    public class DataPoint
    {
        public string AxisLabel { get; set; } = "";
        public double[] YValues { get; set; } = new double[1];
    }

    public class DataPointCollection : List<DataPoint> { }

    public class Series : ChartNamedElement
    {
        private readonly Dictionary<string, string> custom = new Dictionary<string, string>();

        public Series() { }
        public Series(string name) { Name = name; }

        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public string XValueMember { get; set; } = "";
        public string YValueMembers { get; set; } = "";
        public MarkerStyle MarkerStyle { get; set; }
        public Color Color { get; set; } = Color.Empty;
        public Color MarkerBorderColor { get; set; }
        public Color MarkerColor { get; set; }
        /// <summary>Point label with the keywords #VALX and #VALY.</summary>
        public string Label { get; set; } = "";
        public DataPointCollection Points { get; } = new DataPointCollection();

        /// <summary>Custom properties ("DrawingStyle", "PieLabelStyle", …).</summary>
        public string this[string name]
        {
            get => custom.TryGetValue(name, out var v) ? v : null;
            set => custom[name] = value;
        }

        internal string PointLabel(DataPoint p) =>
            Label.Replace("#VALX", p.AxisLabel).Replace("#VALY", p.YValues[0].ToString("0.##", CultureInfo.InvariantCulture));
    }

    public class LabelStyle
    {
        public string Format { get; set; } = "";
    }

    public class Axis
    {
        public double Interval { get; set; }
        public LabelStyle LabelStyle { get; } = new LabelStyle();
    }

    public class ChartArea3DStyle
    {
        public bool Enable3D { get; set; }
        public int Rotation { get; set; }
    }

    public class ChartArea : ChartNamedElement
    {
        public ChartArea() { }
        public ChartArea(string name) { Name = name; }
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public ChartArea3DStyle Area3DStyle { get; } = new ChartArea3DStyle();
    }

    public class Legend : ChartNamedElement
    {
        public Legend() { }
        public Legend(string name) { Name = name; }
        public bool Enabled { get; set; } = true;
        public Docking Docking { get; set; } = Docking.Right;
    }

    public class Title : ChartNamedElement
    {
        public string Text { get; set; } = "";
        public Font Font { get; set; }
    }

    public class BorderSkin
    {
        public BorderSkinStyle SkinStyle { get; set; }
    }

    public class HitTestResult
    {
        public ChartElementType ChartElementType { get; internal set; }
        public int PointIndex { get; internal set; } = -1;
        public Series Series { get; internal set; }
    }

    public class ToolTipEventArgs : EventArgs
    {
        internal ToolTipEventArgs(HitTestResult hit) { HitTestResult = hit; }
        public HitTestResult HitTestResult { get; }
        public string Text { get; set; } = "";
    }

    public class Chart : Control
    {
        private static readonly Color[] Palette = { Color.SteelBlue, Color.DarkOrange, Color.SeaGreen, Color.Crimson, Color.MediumPurple, Color.Goldenrod, Color.Teal, Color.SlateGray };
        private readonly ToolTip tip = new ToolTip();
        private object dataSource;
        private bool bound;
        // What was drawn last, for the hit test: a rectangle or a pie slice per point.
        private readonly List<Tuple<Series, int, RectangleF>> columns = new List<Tuple<Series, int, RectangleF>>();
        private readonly List<Tuple<Series, int, PointF, float, float, float>> slices = new List<Tuple<Series, int, PointF, float, float, float>>();
        private string lastTip;

        public Chart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
            Series.changed = Rebind;
        }

        public SeriesCollection Series { get; } = new SeriesCollection();
        public ChartAreaCollection ChartAreas { get; } = new ChartAreaCollection();
        public LegendCollection Legends { get; } = new LegendCollection();
        public TitleCollection Titles { get; } = new TitleCollection();
        public BorderSkin BorderSkin { get; } = new BorderSkin();

        /// <summary>A DataTable or DataView; the series take their points from it when the chart is drawn or DataBind is called.</summary>
        public object DataSource
        {
            get => dataSource;
            set
            {
                dataSource = value;
                Rebind();
            }
        }

        public event EventHandler<ToolTipEventArgs> GetToolTipText;

        private void Rebind()
        {
            bound = false;
            Invalidate();
        }

        /// <summary>Fills each series' points from the data source (X label, first Y value).</summary>
        public void DataBind()
        {
            bound = true;
            // Only a DataTable or DataView gives rows; any other non-null source leaves each bound
            // series with no points, whereas the real Chart also binds lists and other
            // enumerables.
            IEnumerable<DataRow> rows = dataSource is DataView dv ? dv.Cast<DataRowView>().Select(r => r.Row)
                : dataSource is DataTable dt ? dt.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted) : Enumerable.Empty<DataRow>();
            foreach (Series s in Series)
            {
                if (dataSource == null || s.YValueMembers == "") continue;
                s.Points.Clear();
                foreach (DataRow r in rows)
                {
                    object y = r[s.YValueMembers.Split(',')[0].Trim()];
                    double v = y is DBNull ? 0 : Convert.ToDouble(y, CultureInfo.InvariantCulture);
                    s.Points.Add(new DataPoint { AxisLabel = s.XValueMember == "" ? "" : Convert.ToString(r[s.XValueMember]), YValues = new[] { v } });
                }
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (!bound) DataBind();
            Graphics g = e.Graphics;
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            columns.Clear();
            slices.Clear();
            RectangleF area = new RectangleF(8, 8, Width - 16, Height - 16);
            foreach (Title t in Titles)
            {
                Font f = t.Font ?? Font;
                SizeF sz = g.MeasureString(t.Text, f);
                g.DrawString(t.Text, f, Brushes.Black, area.Left + (area.Width - sz.Width) / 2, area.Top);
                area.Y += sz.Height + 4;
                area.Height -= sz.Height + 4;
            }
            var drawn = Series.Where(s => s.Points.Count > 0).ToList();
            for (int i = 0; i < drawn.Count; i++)
            {
                if (drawn[i].Color.IsEmpty) drawn[i].Color = Palette[i % Palette.Length];
            }
            // Only the first legend is used, and it is always laid out as one row under the titles
            // with Docking ignored; the real Chart places the legend on its docked side.
            if (Legends.Count > 0 && Legends[0].Enabled && drawn.Count > 0)
            {
                float x = area.Left;
                foreach (Series s in drawn)
                {
                    using (var b = new SolidBrush(s.Color)) g.FillRectangle(b, x, area.Top + 3, 10, 10);
                    g.DrawString(s.Name, Font, Brushes.Black, x + 12, area.Top);
                    x += 12 + g.MeasureString(s.Name, Font).Width + 10;
                }
                area.Y += Font.Height + 4;
                area.Height -= Font.Height + 4;
            }
            if (area.Width < 20 || area.Height < 20 || drawn.Count == 0) return;
            // Only Pie has its own drawing. Point, Line and Bar series are drawn as columns here,
            // where the real Chart draws markers, lines and horizontal bars.
            if (drawn[0].ChartType == SeriesChartType.Pie) DrawPie(g, drawn[0], area);
            else DrawColumns(g, drawn, area);
        }

        private void DrawColumns(Graphics g, List<Series> drawn, RectangleF area)
        {
            int n = drawn.Max(s => s.Points.Count);
            double max = Math.Max(0, drawn.SelectMany(s => s.Points).Max(p => p.YValues[0]));
            double min = Math.Min(0, drawn.SelectMany(s => s.Points).Min(p => p.YValues[0]));
            if (max == min) max = min + 1;
            string fmt = ChartAreas.Count > 0 ? ChartAreas[0].AxisY.LabelStyle.Format : "";
            Func<double, string> text = v => fmt == "" ? v.ToString("#,##0", CultureInfo.InvariantCulture) : v.ToString(fmt.Trim('\''), CultureInfo.InvariantCulture);
            float axisW = Math.Max(g.MeasureString(text(max), Font).Width, g.MeasureString(text(min), Font).Width) + 6;
            float labelH = Font.Height * 2 + 4;
            RectangleF plot = new RectangleF(area.Left + axisW, area.Top, area.Width - axisW, area.Height - labelH);
            Func<double, float> yOf = v => (float)(plot.Bottom - (v - min) / (max - min) * plot.Height);
            // Always draws five gridlines with labels from min to max, ignoring Axis.Interval; the
            // real Chart spaces the labels by Interval when it is set.
            for (int k = 0; k <= 4; k++)
            {
                double v = min + (max - min) * k / 4;
                float y = yOf(v);
                g.DrawLine(Pens.Gainsboro, plot.Left, y, plot.Right, y);
                string s = text(v);
                g.DrawString(s, Font, Brushes.Black, plot.Left - g.MeasureString(s, Font).Width - 2, y - Font.Height / 2f);
            }
            g.DrawLine(Pens.Gray, plot.Left, plot.Top, plot.Left, plot.Bottom);
            float slot = plot.Width / n;
            float barW = slot * 0.8f / drawn.Count;
            for (int i = 0; i < n; i++)
            {
                for (int j = 0; j < drawn.Count; j++)
                {
                    if (i >= drawn[j].Points.Count) continue;
                    double v = drawn[j].Points[i].YValues[0];
                    float top = yOf(Math.Max(v, 0)), bottom = yOf(Math.Min(v, 0));
                    var r = new RectangleF(plot.Left + slot * i + slot * 0.1f + barW * j, top, barW, Math.Max(1, bottom - top));
                    using (var b = new SolidBrush(drawn[j].Color)) g.FillRectangle(b, r);
                    columns.Add(Tuple.Create(drawn[j], i, r));
                }
                string label = drawn[0].Points.Count > i ? drawn[0].Points[i].AxisLabel : "";
                var lr = new RectangleF(plot.Left + slot * i, plot.Bottom + 2, slot, labelH);
                using (var sf = new StringFormat { Alignment = StringAlignment.Center, Trimming = StringTrimming.EllipsisCharacter })
                    g.DrawString(label, Font, Brushes.Black, lr, sf);
            }
        }

        private void DrawPie(Graphics g, Series s, RectangleF area)
        {
            double total = s.Points.Sum(p => Math.Max(0, p.YValues[0]));
            if (total <= 0) return;
            // room for the point labels on both sides
            float labelW = s.Label == "" ? 0 : s.Points.Max(p => g.MeasureString(s.PointLabel(p), Font).Width) + 10;
            float d = Math.Min(area.Width - labelW * 2, area.Height - Font.Height * 2);
            if (d < 10) return;
            var pie = new RectangleF(area.Left + (area.Width - d) / 2, area.Top + Font.Height + (area.Height - Font.Height * 2 - d) / 2, d, d);
            var center = new PointF(pie.Left + d / 2, pie.Top + d / 2);
            float start = -90f + (ChartAreas.Count > 0 ? ChartAreas[0].Area3DStyle.Rotation : 0);
            for (int i = 0; i < s.Points.Count; i++)
            {
                float sweep = (float)(Math.Max(0, s.Points[i].YValues[0]) / total * 360.0);
                Color c = Palette[i % Palette.Length];
                using (var b = new SolidBrush(Color.FromArgb(s.Color.IsEmpty ? 255 : s.Color.A, c))) g.FillPie(b, pie.X, pie.Y, d, d, start, sweep);
                g.DrawPie(Pens.White, pie.X, pie.Y, d, d, start, sweep);
                slices.Add(Tuple.Create(s, i, center, d / 2, start, sweep));
                double mid = (start + sweep / 2) * Math.PI / 180;
                string label = s.Label == "" ? "" : s.PointLabel(s.Points[i]);
                SizeF sz = g.MeasureString(label, Font);
                float lx = center.X + (float)Math.Cos(mid) * (d / 2 + 8), ly = center.Y + (float)Math.Sin(mid) * (d / 2 + 8);
                g.DrawString(label, Font, Brushes.Black, Math.Cos(mid) < 0 ? lx - sz.Width : lx, ly - sz.Height / 2);
                start += sweep;
            }
        }

        /// <summary>The data point under (x, y) of the last drawing.</summary>
        public HitTestResult HitTest(int x, int y)
        {
            // Only data points are found here; titles, axes, legend items and the plotting area
            // give Nothing, unlike the real HitTest.
            var hit = new HitTestResult { ChartElementType = ChartElementType.Nothing };
            foreach (var c in columns)
            {
                if (c.Item3.Contains(x, y)) return new HitTestResult { ChartElementType = ChartElementType.DataPoint, Series = c.Item1, PointIndex = c.Item2 };
            }
            foreach (var s in slices)
            {
                double dx = x - s.Item3.X, dy = y - s.Item3.Y;
                if (Math.Sqrt(dx * dx + dy * dy) > s.Item4) continue;
                double a = (Math.Atan2(dy, dx) * 180 / Math.PI - s.Item5 + 720) % 360;
                if (a <= s.Item6) return new HitTestResult { ChartElementType = ChartElementType.DataPoint, Series = s.Item1, PointIndex = s.Item2 };
            }
            return hit;
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            var args = new ToolTipEventArgs(HitTest(e.X, e.Y));
            GetToolTipText?.Invoke(this, args);
            if (args.Text != lastTip)
            {
                lastTip = args.Text;
                tip.SetToolTip(this, args.Text);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) tip.Dispose();
            base.Dispose(disposing);
        }
    }
}
