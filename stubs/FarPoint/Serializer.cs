// Stand-in for FarPoint Spread for Windows Forms (see FpSpread.cs): Serializer writes a sheet to
// XML and reads it back as a new sheet, which the screens use to copy a template sheet: the copy has
// the same size, row and column settings, header and data cells (values, spans, notes, styles and
// cell types) and sheet settings.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Reflection;
using System.Xml.Linq;
using FarPoint.Win.Spread;
using FarPoint.Win.Spread.CellType;

namespace FarPoint.Win
{
    public static class Serializer
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>The object as XML under an element with the given name (sheets only).</summary>
        public static string GetObjectXml(object obj, string name)
        {
            // Unlike the library's Serializer, which accepts any object that supports its
            // serialization interface, this stub writes only a SheetView and throws
            // NotSupportedException for anything else, null included.
            if (!(obj is SheetView s)) throw new NotSupportedException("Serializer handles sheets only: " + obj?.GetType());
            return WriteSheet(s, string.IsNullOrEmpty(name) ? "Sheet" : name).ToString();
        }

        /// <summary>A new object of the given type read from XML made by GetObjectXml; null when the XML holds none.</summary>
        public static object LoadObjectXml(Type type, string xml, string name)
        {
            // Likewise, only SheetView can be read back: any other requested type gives null here
            // rather than a restored object of that type.
            if (type != typeof(SheetView) || string.IsNullOrEmpty(xml)) return null;
            var root = XElement.Parse(xml);
            if (!string.IsNullOrEmpty(name) && root.Name.LocalName != name) root = root.Element(name);
            return root == null ? null : ReadSheet(root);
        }

        // ---------------- writing ----------------
        static XElement WriteSheet(SheetView s, string name)
        {
            var x = new XElement(name,
                new XAttribute("SheetName", s.SheetName ?? ""),
                new XAttribute("Visible", s.Visible), new XAttribute("Protect", s.Protect),
                new XAttribute("ReferenceStyle", s.ReferenceStyle), new XAttribute("VisualStyles", s.VisualStyles),
                new XAttribute("GrayAreaBackColor", ColorText(s.GrayAreaBackColor)),
                new XAttribute("SelectionBackColor", ColorText(s.SelectionBackColor)),
                new XAttribute("SelectionForeColor", ColorText(s.SelectionForeColor)),
                new XAttribute("FrozenColumnCount", s.FrozenColumnCount), new XAttribute("FrozenRowCount", s.FrozenRowCount),
                new XAttribute("FrozenTrailingRowCount", s.FrozenTrailingRowCount),
                new XAttribute("OperationMode", s.OperationMode), new XAttribute("SelectionPolicy", s.SelectionPolicy),
                new XAttribute("SelectionUnit", s.SelectionUnit),
                new XAttribute("ActiveRow", s.ActiveRowIndex), new XAttribute("ActiveColumn", s.ActiveColumnIndex),
                new XAttribute("AutoGenerateColumns", s.AutoGenerateColumns),
                new XAttribute("ColumnHeaderAutoText", s.ColumnHeader.AutoText), new XAttribute("ColumnHeaderAutoTextIndex", s.ColumnHeader.AutoTextIndex),
                new XAttribute("ColumnHeaderVisible", s.ColumnHeader.Visible),
                new XAttribute("RowHeaderAutoText", s.RowHeader.AutoText), new XAttribute("RowHeaderAutoTextIndex", s.RowHeader.AutoTextIndex),
                new XAttribute("RowHeaderVisible", s.RowHeader.Visible),
                new XAttribute("ColumnFooterVisible", s.ColumnFooter.Visible));
            x.Add(WriteGridLine("HorizontalGridLine", s.HorizontalGridLine), WriteGridLine("VerticalGridLine", s.VerticalGridLine));
            x.Add(WriteStyle("SheetCornerStyle", s.SheetCornerStyle), WriteStyle("ColumnFooterSheetCornerStyle", s.ColumnFooterSheetCornerStyle),
                WriteStyle("FilterBarHeaderStyle", s.FilterBarHeaderStyle), WriteStyle("FilterBarStyle", s.FilterBar.DefaultStyle));
            x.Add(WriteAxis("Rows", s.RowAxis), WriteAxis("Columns", s.ColumnAxis),
                WriteAxis("ColumnHeaderRows", s.ColHead.RowAxis), WriteAxis("RowHeaderColumns", s.RowHead.ColumnAxis),
                WriteAxis("ColumnFooterRows", s.ColFoot.RowAxis));
            x.Add(WriteArea("Data", s.Data), WriteArea("ColumnHeader", s.ColHead), WriteArea("RowHeader", s.RowHead), WriteArea("ColumnFooter", s.ColFoot));
            return x;
        }

        static XElement WriteGridLine(string name, GridLine g)
            => g == null ? null : new XElement(name, new XAttribute("Type", g.Type), new XAttribute("Color", ColorText(g.Color)));

        static XElement WriteAxis(string name, Axis a)
        {
            var x = new XElement(name, new XAttribute("Count", a.Count), new XAttribute("DefaultSize", a.DefaultSize.ToString(Inv)),
                WriteLine("Default", a.Default, -1));
            for (int i = 0; i < a.Lines.Count; i++) if (a.Lines[i] != null) x.Add(WriteLine("Line", a.Lines[i], i));
            return x;
        }

        static XElement WriteLine(string name, LineData l, int index)
        {
            var x = new XElement(name);
            if (index >= 0) x.Add(new XAttribute("Index", index));
            x.Add(new XAttribute("Size", l.Size.ToString(Inv)));
            if (l.Visible.HasValue) x.Add(new XAttribute("Visible", l.Visible.Value));
            if (l.Resizable.HasValue) x.Add(new XAttribute("Resizable", l.Resizable.Value));
            if (l.Label != null) x.Add(new XAttribute("Label", l.Label));
            if (l.DataField != null) x.Add(new XAttribute("DataField", l.DataField));
            if (l.StyleName != null) x.Add(new XAttribute("StyleName", l.StyleName));
            if (l.Tag != null) x.Add(WriteValue("Tag", l.Tag));
            if (l.Style != null) x.Add(WriteStyle("Style", l.Style));
            return x;
        }

        static XElement WriteArea(string name, CellArea a)
        {
            var x = new XElement(name, new XAttribute("HasSpans", a.HasSpans), WriteStyle("DefaultStyle", a.DefaultStyle));
            for (int r = 0; r < a.Store.Rows.Count; r++)
            {
                var row = a.Store.Rows[r];
                if (row == null) continue;
                foreach (var kv in row)
                {
                    var d = kv.Value;
                    var c = new XElement("Cell", new XAttribute("Row", r), new XAttribute("Column", kv.Key));
                    if (d.RowSpan != 1) c.Add(new XAttribute("RowSpan", d.RowSpan));
                    if (d.ColumnSpan != 1) c.Add(new XAttribute("ColumnSpan", d.ColumnSpan));
                    if (d.StyleName != null) c.Add(new XAttribute("StyleName", d.StyleName));
                    if (d.ParseFormatString != null) c.Add(new XAttribute("ParseFormatString", d.ParseFormatString));
                    if (d.ParseFormatInfo is NumberFormatInfo nf)
                        c.Add(new XElement("NumberFormat", new XAttribute("Digits", nf.NumberDecimalDigits),
                            new XAttribute("Group", nf.NumberGroupSeparator), new XAttribute("Decimal", nf.NumberDecimalSeparator),
                            new XAttribute("Negative", nf.NegativeSign)));
                    if (d.Value != null) c.Add(WriteValue("Value", d.Value));
                    if (d.Tag != null) c.Add(WriteValue("Tag", d.Tag));
                    if (d.Style != null) c.Add(WriteStyle("Style", d.Style));
                    x.Add(c);
                }
            }
            return x;
        }

        static XElement WriteValue(string name, object v)
        {
            if (v is DBNull) return new XElement(name, new XAttribute("Type", "DBNull"));
            string text = v is IFormattable f ? f.ToString(v is DateTime ? "o" : null, Inv) : v.ToString();
            var t = v.GetType();
            return new XElement(name, new XAttribute("Type", t.IsPrimitive || v is decimal || v is string || v is DateTime || v is TimeSpan ? t.FullName : "System.String"), text);
        }

        static XElement WriteStyle(string name, StyleInfo s)
        {
            var x = new XElement(name);
            if (s.backColor.HasValue) x.Add(new XAttribute("BackColor", ColorText(s.backColor.Value)));
            if (s.foreColor.HasValue) x.Add(new XAttribute("ForeColor", ColorText(s.foreColor.Value)));
            if (s.noteIndicatorColor.HasValue) x.Add(new XAttribute("NoteIndicatorColor", ColorText(s.noteIndicatorColor.Value)));
            if (s.font != null) x.Add(new XAttribute("Font", string.Join("|", s.font.FontFamily.Name, s.font.Size.ToString(Inv), (int)s.font.Style, (int)s.font.Unit)));
            if (s.locked.HasValue) x.Add(new XAttribute("Locked", s.locked.Value));
            if (s.tabStop.HasValue) x.Add(new XAttribute("TabStop", s.tabStop.Value));
            if (s.canFocus.HasValue) x.Add(new XAttribute("CanFocus", s.canFocus.Value));
            if (s.hAlign.HasValue) x.Add(new XAttribute("HorizontalAlignment", s.hAlign.Value));
            if (s.vAlign.HasValue) x.Add(new XAttribute("VerticalAlignment", s.vAlign.Value));
            if (s.parent != null) x.Add(new XAttribute("Parent", s.parent));
            if (s.visualStyles.HasValue) x.Add(new XAttribute("VisualStyles", s.visualStyles.Value));
            if (s.cellType != null) x.Add(WriteCellType("CellType", s.cellType));
            if (s.renderer != null)
            {
                if (ReferenceEquals(s.renderer, s.cellType)) x.Add(new XAttribute("RendererIsCellType", true));
                else x.Add(WriteCellType("Renderer", s.renderer));
            }
            return x;
        }

        static XElement WriteCellType(string name, object t)
        {
            var x = new XElement(name, new XAttribute("Type", t.GetType().FullName));
            foreach (var p in t.GetType().GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                if (!p.CanRead || !p.CanWrite || p.GetIndexParameters().Length > 0) continue;
                var v = p.GetValue(t);
                if (v == null) continue;
                string text = v is Color c ? ColorText(c) : v is IFormattable f ? f.ToString(v is DateTime ? "o" : null, Inv)
                    : v is string || v is bool || v.GetType().IsEnum ? v.ToString() : null;
                if (text != null) x.Add(new XElement(p.Name, text));
            }
            return x;
        }

        static string ColorText(Color c) => c.IsEmpty ? "" : c.IsNamedColor ? c.Name : c.ToArgb().ToString(Inv);

        // ---------------- reading ----------------
        static SheetView ReadSheet(XElement x)
        {
            var s = new SheetView();
            s.SheetName = (string)x.Attribute("SheetName");
            s.Visible = Bool(x, "Visible", true);
            s.Protect = Bool(x, "Protect", true);
            s.ReferenceStyle = Enum<Spread.Model.ReferenceStyle>(x, "ReferenceStyle");
            s.VisualStyles = Enum<VisualStyles>(x, "VisualStyles");
            s.GrayAreaBackColor = ColorOf((string)x.Attribute("GrayAreaBackColor"));
            s.SelectionBackColor = ColorOf((string)x.Attribute("SelectionBackColor"));
            s.SelectionForeColor = ColorOf((string)x.Attribute("SelectionForeColor"));
            s.HorizontalGridLine = ReadGridLine(x.Element("HorizontalGridLine")) ?? s.HorizontalGridLine;
            s.VerticalGridLine = ReadGridLine(x.Element("VerticalGridLine")) ?? s.VerticalGridLine;
            ReadStyle(x.Element("SheetCornerStyle"), s.SheetCornerStyle);
            ReadStyle(x.Element("ColumnFooterSheetCornerStyle"), s.ColumnFooterSheetCornerStyle);
            ReadStyle(x.Element("FilterBarHeaderStyle"), s.FilterBarHeaderStyle);
            ReadStyle(x.Element("FilterBarStyle"), s.FilterBar.DefaultStyle);
            ReadAxis(x.Element("Rows"), s.RowAxis);
            ReadAxis(x.Element("Columns"), s.ColumnAxis);
            ReadAxis(x.Element("ColumnHeaderRows"), s.ColHead.RowAxis);
            ReadAxis(x.Element("RowHeaderColumns"), s.RowHead.ColumnAxis);
            ReadAxis(x.Element("ColumnFooterRows"), s.ColFoot.RowAxis);
            ReadArea(x.Element("Data"), s.Data);
            ReadArea(x.Element("ColumnHeader"), s.ColHead);
            ReadArea(x.Element("RowHeader"), s.RowHead);
            ReadArea(x.Element("ColumnFooter"), s.ColFoot);
            s.ColumnHeader.AutoText = Enum<HeaderAutoText>(x, "ColumnHeaderAutoText");
            s.ColumnHeader.AutoTextIndex = (int?)x.Attribute("ColumnHeaderAutoTextIndex") ?? -1;
            s.ColumnHeader.Visible = Bool(x, "ColumnHeaderVisible", true);
            s.RowHeader.AutoText = Enum<HeaderAutoText>(x, "RowHeaderAutoText");
            s.RowHeader.AutoTextIndex = (int?)x.Attribute("RowHeaderAutoTextIndex") ?? -1;
            s.RowHeader.Visible = Bool(x, "RowHeaderVisible", true);
            s.ColumnFooter.Visible = Bool(x, "ColumnFooterVisible", false);
            s.FrozenColumnCount = (int?)x.Attribute("FrozenColumnCount") ?? 0;
            s.FrozenRowCount = (int?)x.Attribute("FrozenRowCount") ?? 0;
            s.FrozenTrailingRowCount = (int?)x.Attribute("FrozenTrailingRowCount") ?? 0;
            s.OperationMode = Enum<OperationMode>(x, "OperationMode");
            s.SelectionPolicy = Enum<Spread.Model.SelectionPolicy>(x, "SelectionPolicy");
            s.SelectionUnit = Enum<Spread.Model.SelectionUnit>(x, "SelectionUnit");
            s.AutoGenerateColumns = Bool(x, "AutoGenerateColumns", true);
            s.SetActiveQuiet((int?)x.Attribute("ActiveRow") ?? 0, (int?)x.Attribute("ActiveColumn") ?? 0);
            return s;
        }

        static bool Bool(XElement x, string name, bool fallback) => (bool?)x.Attribute(name) ?? fallback;

        static T Enum<T>(XElement x, string name) where T : struct
        {
            var a = (string)x.Attribute(name);
            return a != null && System.Enum.TryParse(a, out T v) ? v : default(T);
        }

        static GridLine ReadGridLine(XElement x)
        {
            if (x == null) return null;
            return new GridLine(Enum<GridLineType>(x, "Type"), ColorOf((string)x.Attribute("Color")));
        }

        static void ReadAxis(XElement x, Axis a)
        {
            if (x == null) return;
            a.Lines.Clear();
            a.Count = (int)x.Attribute("Count");
            a.DefaultSize = float.Parse((string)x.Attribute("DefaultSize"), Inv);
            a.Default = ReadLine(x.Element("Default"));
            foreach (var l in x.Elements("Line"))
            {
                int i = (int)l.Attribute("Index");
                while (a.Lines.Count <= i) a.Lines.Add(null);
                a.Lines[i] = ReadLine(l);
            }
        }

        static LineData ReadLine(XElement x)
        {
            var l = new LineData
            {
                Size = float.Parse((string)x.Attribute("Size"), Inv),
                Visible = (bool?)x.Attribute("Visible"),
                Resizable = (bool?)x.Attribute("Resizable"),
                Label = (string)x.Attribute("Label"),
                DataField = (string)x.Attribute("DataField"),
                StyleName = (string)x.Attribute("StyleName"),
            };
            if (x.Element("Tag") != null) l.Tag = ReadValue(x.Element("Tag"));
            if (x.Element("Style") != null) { l.Style = new StyleInfo(); ReadStyle(x.Element("Style"), l.Style); }
            return l;
        }

        static void ReadArea(XElement x, CellArea a)
        {
            if (x == null) return;
            a.Store = new CellStore();
            a.HasSpans = Bool(x, "HasSpans", false);
            ReadStyle(x.Element("DefaultStyle"), a.DefaultStyle);
            foreach (var c in x.Elements("Cell"))
            {
                var d = a.Data((int)c.Attribute("Row"), (int)c.Attribute("Column"), true);
                d.RowSpan = (int?)c.Attribute("RowSpan") ?? 1;
                d.ColumnSpan = (int?)c.Attribute("ColumnSpan") ?? 1;
                d.StyleName = (string)c.Attribute("StyleName");
                d.ParseFormatString = (string)c.Attribute("ParseFormatString");
                var nf = c.Element("NumberFormat");
                if (nf != null)
                {
                    var info = (NumberFormatInfo)Inv.NumberFormat.Clone();
                    info.NumberDecimalDigits = (int)nf.Attribute("Digits");
                    info.NumberGroupSeparator = (string)nf.Attribute("Group");
                    info.NumberDecimalSeparator = (string)nf.Attribute("Decimal");
                    info.NegativeSign = (string)nf.Attribute("Negative");
                    d.ParseFormatInfo = info;
                }
                if (c.Element("Value") != null) d.Value = ReadValue(c.Element("Value"));
                if (c.Element("Tag") != null) d.Tag = ReadValue(c.Element("Tag"));
                if (c.Element("Style") != null) { d.Style = new StyleInfo(); ReadStyle(c.Element("Style"), d.Style); }
            }
        }

        static object ReadValue(XElement x)
        {
            string type = (string)x.Attribute("Type"), text = x.Value;
            switch (type)
            {
                case "DBNull": return DBNull.Value;
                case "System.String": return text;
                case "System.DateTime": return DateTime.Parse(text, Inv, DateTimeStyles.RoundtripKind);
                case "System.TimeSpan": return TimeSpan.Parse(text, Inv);
                case "System.Boolean": return bool.Parse(text);
                case "System.Char": return text.Length > 0 ? text[0] : '\0';
            }
            var t = Type.GetType(type);
            return t == null ? text : Convert.ChangeType(text, t, Inv);
        }

        static void ReadStyle(XElement x, StyleInfo s)
        {
            if (x == null) return;
            string a(string n) => (string)x.Attribute(n);
            if (a("BackColor") != null) s.backColor = ColorOf(a("BackColor"));
            if (a("ForeColor") != null) s.foreColor = ColorOf(a("ForeColor"));
            if (a("NoteIndicatorColor") != null) s.noteIndicatorColor = ColorOf(a("NoteIndicatorColor"));
            if (a("Font") != null)
            {
                var p = a("Font").Split('|');
                s.font = new Font(p[0], float.Parse(p[1], Inv), (FontStyle)int.Parse(p[2], Inv), (GraphicsUnit)int.Parse(p[3], Inv));
            }
            s.locked = (bool?)x.Attribute("Locked");
            s.tabStop = (bool?)x.Attribute("TabStop");
            s.canFocus = (bool?)x.Attribute("CanFocus");
            if (a("HorizontalAlignment") != null) s.hAlign = Enum<CellHorizontalAlignment>(x, "HorizontalAlignment");
            if (a("VerticalAlignment") != null) s.vAlign = Enum<CellVerticalAlignment>(x, "VerticalAlignment");
            s.parent = a("Parent");
            if (a("VisualStyles") != null) s.visualStyles = Enum<VisualStyles>(x, "VisualStyles");
            if (x.Element("CellType") != null) s.cellType = ReadCellType(x.Element("CellType")) as ICellType;
            if (Bool(x, "RendererIsCellType", false)) s.renderer = s.cellType as IRenderer;
            else if (x.Element("Renderer") != null) s.renderer = ReadCellType(x.Element("Renderer")) as IRenderer;
        }

        static object ReadCellType(XElement x)
        {
            var t = typeof(BaseCellType).Assembly.GetType((string)x.Attribute("Type"));
            if (t == null) return null;
            var o = Activator.CreateInstance(t);
            foreach (var e in x.Elements())
            {
                var p = t.GetProperty(e.Name.LocalName);
                if (p == null || !p.CanWrite) continue;
                var pt = p.PropertyType;
                object v = pt == typeof(Color) ? ColorOf(e.Value)
                    : pt.IsEnum ? System.Enum.Parse(pt, e.Value)
                    : pt == typeof(DateTime) ? DateTime.Parse(e.Value, Inv, DateTimeStyles.RoundtripKind)
                    : pt == typeof(TimeSpan) ? TimeSpan.Parse(e.Value, Inv)
                    : Convert.ChangeType(e.Value, pt, Inv);
                p.SetValue(o, v);
            }
            return o;
        }

        static Color ColorOf(string text)
        {
            if (string.IsNullOrEmpty(text)) return Color.Empty;
            return int.TryParse(text, NumberStyles.Integer, Inv, out int argb) ? Color.FromArgb(argb) : Color.FromName(text);
        }
    }
}
