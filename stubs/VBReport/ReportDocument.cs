// Stand-in for VBReport8's finished report document (see CellReport.cs): the filled workbook, one
// sheet per page, as the preview form shows, saves and prints it.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using ClosedXML.Excel;

namespace AdvanceSoftware.VBReport8
{
    public sealed class ReportDocument : IDisposable
    {
        internal sealed class PageBlock
        {
            public string Sheet;
            public int FirstRow, LastRow;
        }

        readonly byte[] content;
        readonly XLWorkbook book;
        readonly List<PageBlock> pages;

        // The filled workbook is kept as its saved bytes (a ClosedXML workbook saves to a stream
        // once) and read back for the pages.
        internal ReportDocument(string name, XLWorkbook filled, List<PageBlock> pages)
        {
            Name = name;
            using (var ms = new MemoryStream())
            {
                filled.SaveAs(ms);
                content = ms.ToArray();
            }
            book = new XLWorkbook(new MemoryStream(content));
            this.pages = pages;
        }

        /// <summary>The name given to Report.Start.</summary>
        public string Name { get; }

        public int PageCount => pages.Count;

        /// <summary>Writes the workbook as .xlsx to the path, whatever its extension.</summary>
        public void SaveAs(string path)
        {
            using (var fs = new FileStream(path, FileMode.Create, FileAccess.Write)) Save(fs);
        }

        public void Save(Stream stream) => stream.Write(content, 0, content.Length);

        /// <summary>
        /// The texts of a page (0-based) as the sheet shows them, one row per sheet row of the page
        /// and one column per sheet column (named A, B, ...); TableName is the page's sheet name.
        /// </summary>
        public DataTable GetPageTable(int pageIndex)
        {
            var block = pages[pageIndex];
            var ws = book.Worksheet(block.Sheet);
            int first = block.FirstRow > 0 ? block.FirstRow : 1;
            int last = block.LastRow > 0 ? block.LastRow : ws.LastRowUsed()?.RowNumber() ?? 0;
            int lastCol = ws.LastColumnUsed(XLCellsUsedOptions.All)?.ColumnNumber() ?? 0;
            var table = new DataTable(ws.Name);
            for (int c = 1; c <= lastCol; c++) table.Columns.Add(ws.Column(c).ColumnLetter(), typeof(string));
            for (int r = first; r <= last; r++)
            {
                var row = table.NewRow();
                for (int c = 1; c <= lastCol; c++) row[c - 1] = ws.Cell(r, c).GetFormattedString();
                table.Rows.Add(row);
            }
            return table;
        }

        /// <summary>Prints on the named printer (empty: the first installed one); returns the file written.</summary>
        public string Print(string printerName) => PrintDevice.PrintToFile(this, printerName);

        public void Dispose() => book.Dispose();
    }
}
