// Stand-in for AdvanceSoftware VBReport8's CellReport, the component that fills an Excel template
// page by page. Written from this project's callers; the work is done by the NuGet package ClosedXML.
// The report is a new workbook with one sheet per page, each a copy of the template's design sheet;
// GetDocument hands it to the preview as a ReportDocument (ReportDocument.cs), and printing is the
// file-writing stand-in in PrintDevice.cs.
//
// Named-cell convention for the templates (xls/FkHb_ListFmt<PGID>_<PGNM>.xlsx):
// - A template sheet is the design of one page; Page.Start(sheetName, "1") names it.
// - A cell whose whole text is "**Name" is the named cell "**Name". Cell("**Name").Value writes it;
//   Cell("**Name", x, y) writes the cell x columns right of and y rows below it, so a detail marker
//   sits on the first detail row and y counts the rows written so far. A name stands once a sheet.
// - Page.Repeat(r1, r2) makes sheet rows r1 to r2 (1-based) the page: rows below r2 are dropped from
//   the page and r1:r2 is its print area. Page.Next starts the next page from the same design sheet.
//   Output sheets are named by their page number ("1", "2", ...).
// - Pos(x1, y1, x2, y2) is a block of the current page by 0-based column and row: Pos(1, 8, 14, 8) is
//   B9:O9. The programs draw their detail lines with Pos(1, StartRow + n - 1, Cols, ...), so a template
//   puts its detail markers on sheet row StartRow, its first column in B, and leaves column A as the
//   margin.
// - Markers that nothing wrote are blanked when their page ends. Formats, fonts, lines, column
//   widths and page settings of the design stay on every page.
// - A name missing from the sheet raises the Error event (ErrorCode CellNotFound, once a name and
//   sheet in a report) and the write is skipped; a missing template, sheet or document, or a call
//   out of order, raises Error and throws a ReportException.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using ClosedXML.Excel;

namespace AdvanceSoftware.VBReport8
{
    /// <summary>Fills a copy of an .xlsx template page by page.</summary>
    public class CellReport : Component
    {
        XLWorkbook template, output;
        string reportName;
        IXLWorksheet design, page;
        int pageNo;
        Dictionary<string, IXLAddress> marks;
        readonly Dictionary<string, Dictionary<string, IXLAddress>> marksBySheet = new Dictionary<string, Dictionary<string, IXLAddress>>();
        List<ReportDocument.PageBlock> pages;
        readonly Dictionary<string, ReportDocument> documents = new Dictionary<string, ReportDocument>();
        readonly HashSet<string> missing = new HashSet<string>();

        public CellReport()
        {
            Report = new ReportCommand(this);
            Page = new PageCommand(this);
        }

        public CellReport(IContainer container) : this() { container?.Add(this); }

        /// <summary>Path of the .xlsx template; read by Report.Start.</summary>
        public string FileName { get; set; }

        /// <summary>Set by the designers; the stand-in keeps the report in memory.</summary>
        public string TemporaryPath { get; set; }

        public ReportCommand Report { get; }
        public PageCommand Page { get; }

        /// <summary>Raised for every failure before the step is skipped or the call throws.</summary>
        public event EventHandler<ReportErrorEventArgs> Error;

        /// <summary>The named cell of the current page, moved x columns and y rows.</summary>
        public CellRange Cell(string name, int x = 0, int y = 0)
        {
            RequirePage();
            if (!marks.TryGetValue(name, out var at))
            {
                if (missing.Add(design.Name + "\t" + name))
                    Raise(ReportErrorCode.CellNotFound, $"セル {name} がシート {design.Name} にありません");
                return new CellRange(null);
            }
            return new CellRange(page.Range(at.RowNumber + y, at.ColumnNumber + x, at.RowNumber + y, at.ColumnNumber + x));
        }

        /// <summary>A block of the current page by 0-based column and row.</summary>
        public CellRange Pos(int x1, int y1, int x2, int y2)
        {
            RequirePage();
            return new CellRange(page.Range(y1 + 1, x1 + 1, y2 + 1, x2 + 1));
        }

        /// <summary>The finished report that Report.Start(name) ... Report.End built.</summary>
        public ReportDocument GetDocument(string name)
        {
            ReportDocument doc = null;
            if (name == null || !documents.TryGetValue(name, out doc))
                Fail(ReportErrorCode.DocumentNotFound, $"帳票 {name} は作成されていません");
            return doc;
        }

        void Raise(ReportErrorCode code, string message) => Error?.Invoke(this, new ReportErrorEventArgs(code, message));

        void Fail(ReportErrorCode code, string message)
        {
            Raise(code, message);
            throw new ReportException(code, message);
        }

        void RequirePage()
        {
            if (page == null) Fail(ReportErrorCode.NotStarted, "ページが開始されていません");
        }

        internal void StartReport(string name)
        {
            EndReport();
            if (string.IsNullOrEmpty(FileName) || !File.Exists(FileName))
                Fail(ReportErrorCode.TemplateNotFound, $"テンプレートがありません: {FileName}");
            template = new XLWorkbook(new MemoryStream(File.ReadAllBytes(FileName)));
            output = new XLWorkbook();
            reportName = name;
            pages = new List<ReportDocument.PageBlock>();
            marksBySheet.Clear();
            missing.Clear();
        }

        internal void EndReport()
        {
            if (output == null) return;
            EndPage();
            documents.TryGetValue(reportName, out var old);
            old?.Dispose();
            documents.Remove(reportName);
            if (pages.Count > 0) documents[reportName] = new ReportDocument(reportName, output, pages);
            output.Dispose();
            template.Dispose();
            template = null;
            output = null;
            design = null;
        }

        internal void StartPage(string sheetName, string number)
        {
            if (output == null) Fail(ReportErrorCode.NotStarted, "帳票が開始されていません");
            if (!template.TryGetWorksheet(sheetName, out var sheet))
                Fail(ReportErrorCode.SheetNotFound, $"シート {sheetName} がテンプレートにありません");
            EndPage();
            design = sheet;
            if (!marksBySheet.TryGetValue(sheetName, out marks))
            {
                marks = new Dictionary<string, IXLAddress>();
                foreach (var c in design.CellsUsed())
                    if (c.DataType == XLDataType.Text && c.GetString().StartsWith("**"))
                        marks[c.GetString().Trim()] = c.Address;
                marksBySheet[sheetName] = marks;
            }
            NewPage(int.TryParse(number, out var n) ? n : 1);
        }

        internal void NextPage()
        {
            if (design == null) Fail(ReportErrorCode.NotStarted, "ページが開始されていません");
            EndPage();
            NewPage(pageNo + 1);
        }

        void NewPage(int number)
        {
            pageNo = number;
            while (output.Worksheets.Contains(pageNo.ToString())) pageNo++;
            page = design.CopyTo(output, pageNo.ToString());
            pages.Add(new ReportDocument.PageBlock { Sheet = page.Name });
        }

        internal void RepeatRows(int firstRow, int lastRow)
        {
            RequirePage();
            int last = page.LastRowUsed(XLCellsUsedOptions.All)?.RowNumber() ?? 0;
            if (last > lastRow) page.Rows(lastRow + 1, last).Delete();
            int lastCol = Math.Max(1, page.LastColumnUsed(XLCellsUsedOptions.All)?.ColumnNumber() ?? 1);
            page.PageSetup.PrintAreas.Clear();
            page.PageSetup.PrintAreas.Add(firstRow, 1, lastRow, lastCol);
            var block = pages[pages.Count - 1];
            block.FirstRow = firstRow;
            block.LastRow = lastRow;
        }

        internal void EndPage()
        {
            if (page == null) return;
            foreach (var m in marks)
            {
                var c = page.Cell(m.Value.RowNumber, m.Value.ColumnNumber);
                if (c.DataType == XLDataType.Text && c.GetString().Trim() == m.Key) c.Value = Blank.Value;
            }
            page = null;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                template?.Dispose();
                output?.Dispose();
                foreach (var d in documents.Values) d.Dispose();
                documents.Clear();
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>Report.Start / File / End.</summary>
    public sealed class ReportCommand
    {
        readonly CellReport owner;
        internal ReportCommand(CellReport owner) { this.owner = owner; }

        /// <summary>Opens the template (FileName) and begins the report kept under this name.</summary>
        public void Start(string name) => owner.StartReport(name);

        /// <summary>Output to a document: the only output of the stand-in, so nothing to switch.</summary>
        public void File() { }

        /// <summary>Ends the open page and keeps the report for GetDocument; a second call does nothing.</summary>
        public void End() => owner.EndReport();
    }

    /// <summary>Page.Start / Repeat / Next / End.</summary>
    public sealed class PageCommand
    {
        readonly CellReport owner;
        internal PageCommand(CellReport owner) { this.owner = owner; }

        /// <summary>Starts page pageNo as a copy of the template's design sheet.</summary>
        public void Start(string sheetName, string pageNo) => owner.StartPage(sheetName, pageNo);

        /// <summary>Sheet rows firstRow to lastRow (1-based) make up the current page.</summary>
        public void Repeat(int firstRow, int lastRow) => owner.RepeatRows(firstRow, lastRow);

        /// <summary>Ends the current page and starts the next one from the same design sheet.</summary>
        public void Next(bool newPage) => owner.NextPage();

        /// <summary>Ends the current page; a second call does nothing.</summary>
        public void End() => owner.EndPage();
    }

    /// <summary>A cell or block of the current page.</summary>
    public sealed class CellRange
    {
        readonly IXLRange range;
        internal CellRange(IXLRange range) { this.range = range; Attr = new CellAttr(range); }

        /// <summary>Writes the value into every cell; DBNull and Nothing leave them blank.</summary>
        public object Value
        {
            set
            {
                if (range == null) return;
                var v = ToCellValue(value);
                foreach (var c in range.Cells()) c.Value = v;
            }
        }

        public CellAttr Attr { get; }

        static XLCellValue ToCellValue(object value)
        {
            switch (value)
            {
                case null: case DBNull _: return Blank.Value;
                case string s: return s;
                case bool b: return b;
                case DateTime d: return d;
                case TimeSpan t: return t;
                case byte _: case sbyte _: case short _: case ushort _: case int _: case uint _:
                case long _: case ulong _: case float _: case double _: case decimal _:
                    return Convert.ToDouble(value);
                default: return value.ToString();
            }
        }
    }

    /// <summary>Number format, font style and lines of a cell or block.</summary>
    public sealed class CellAttr
    {
        readonly IXLRange range;
        internal CellAttr(IXLRange range) { this.range = range; }

        /// <summary>Excel number format, e.g. "#,##0".</summary>
        public string Format { set { if (range != null) range.Style.NumberFormat.Format = value; } }

        public FontStyle FontStyle
        {
            set
            {
                if (range == null) return;
                range.Style.Font.Bold = (value & FontStyle.Bold) != 0;
                range.Style.Font.Italic = (value & FontStyle.Italic) != 0;
            }
        }

        // Each sets the line on every cell of the block, so LineRight over a row draws the rules
        // between its columns.
        public void LineLeft(BorderStyle style, xlColor color) => Line(style, color, (b, s) => b.LeftBorder = s, (b, c) => b.LeftBorderColor = c);
        public void LineTop(BorderStyle style, xlColor color) => Line(style, color, (b, s) => b.TopBorder = s, (b, c) => b.TopBorderColor = c);
        public void LineRight(BorderStyle style, xlColor color) => Line(style, color, (b, s) => b.RightBorder = s, (b, c) => b.RightBorderColor = c);
        public void LineBottom(BorderStyle style, xlColor color) => Line(style, color, (b, s) => b.BottomBorder = s, (b, c) => b.BottomBorderColor = c);

        // Every BorderStyle the programs use is a thin line.
        void Line(BorderStyle style, xlColor color, Action<IXLBorder, XLBorderStyleValues> setStyle, Action<IXLBorder, XLColor> setColor)
        {
            if (range == null) return;
            var border = range.Style.Border;
            setStyle(border, XLBorderStyleValues.Thin);
            if (color == xlColor.Black) setColor(border, XLColor.Black);
        }
    }

    public enum BorderStyle
    {
        Thin = 1,
        ThinLine = Thin,
    }

    /// <summary>Line colours; Automatic keeps the sheet's automatic colour.</summary>
    public enum xlColor
    {
        Automatic = 0,
        Black = 1,
    }

    [Flags]
    public enum FontStyle
    {
        Bold = 1,
        Italic = 2,
    }

    public enum ReportErrorCode
    {
        TemplateNotFound = 1,
        SheetNotFound = 2,
        CellNotFound = 3,
        NotStarted = 4,
        DocumentNotFound = 5,
    }

    public class ReportErrorEventArgs : EventArgs
    {
        public ReportErrorEventArgs(ReportErrorCode errorCode, string message)
        {
            ErrorCode = errorCode;
            Message = message;
        }

        public ReportErrorCode ErrorCode { get; }
        public string Message { get; }
    }

    public class ReportException : Exception
    {
        public ReportException(ReportErrorCode errorCode, string message) : base(message) { ErrorCode = errorCode; }
        public ReportErrorCode ErrorCode { get; }
    }
}
