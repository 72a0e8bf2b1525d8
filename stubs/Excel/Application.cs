// Stand-in for Excel automation: the object that VB's CreateObject("Excel.Application") makes.
// Mono has no COM; its VB runtime looks through the .dll and .exe files of the program's folder for a
// class whose ProgId attribute (or, without one, full name) is the ProgId asked for, so this library
// only has to be in bin/. Workbooks are opened and saved through the NuGet package ClosedXML.
//
// Macros: VBA can't run here. A macro book lists its macros on a sheet named "Macros": column A the
// macro name, column B the action below that does the macro's work, column C the action's setting.
// Run finds the macro in the open books and does that action; a macro no open book lists is an error.
// - ConvertFromReport (args: file, rows per page, first detail row): turns a report written by
//   CellReport (one sheet per page) into one list: the first page whole, then the detail rows of
//   each further page; the sheet is named after the file. The file is saved in place.
// - ImportWorkText (args: work text file): reads the Shift-JIS work text whose first line is the
//   path to write and whose other lines are tab-separated rows, writes the rows into the macro's own
//   book from the cell in column C (default A1) of its first sheet other than "Macros", and saves
//   the book to that path.
// Saving under an extension other than .xlsm drops the "Macros" sheet, as Excel drops the code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using ClosedXML.Excel;

namespace Excel
{
    [ProgId("Excel.Application")]
    public class Application
    {
        internal readonly List<Workbook> open = new List<Workbook>();

        public Application() { Workbooks = new Workbooks(this); }

        public bool Visible { get; set; }
        public bool DisplayAlerts { get; set; } = true;
        public Workbooks Workbooks { get; }

        /// <summary>The book opened last that is still open.</summary>
        public Workbook ActiveWorkbook => open.LastOrDefault();

        /// <summary>Runs a macro ("Macro", "Book.xlsm!Macro" or "'path\Book.xlsm'!Module.Macro").</summary>
        public object Run(object macro, params object[] args)
        {
            string text = Convert.ToString(macro), bookName = null;
            int bang = text.LastIndexOf('!');
            if (bang >= 0)
            {
                bookName = text.Substring(0, bang).Trim('\'');
                bookName = bookName.Substring(bookName.LastIndexOfAny(new[] { '\\', '/' }) + 1);
                text = text.Substring(bang + 1);
            }
            string name = text.Substring(text.LastIndexOf('.') + 1);
            foreach (var wb in open.AsEnumerable().Reverse())
            {
                if (bookName != null && !string.Equals(wb.Name, bookName, StringComparison.OrdinalIgnoreCase)) continue;
                if (!wb.Book.TryGetWorksheet("Macros", out var list)) continue;
                var row = list.RowsUsed().FirstOrDefault(r => string.Equals(r.Cell(1).GetString().Trim(), name, StringComparison.OrdinalIgnoreCase));
                if (row == null) continue;
                string action = row.Cell(2).GetString().Trim(), setting = row.Cell(3).GetString().Trim();
                switch (action)
                {
                    case "ConvertFromReport":
                        Macros.ConvertFromReport(Arg(args, 0), int.Parse(Arg(args, 1)), int.Parse(Arg(args, 2)));
                        return null;
                    case "ImportWorkText":
                        Macros.ImportWorkText(wb, Arg(args, 0), setting == "" ? "A1" : setting);
                        return null;
                    default:
                        throw new COMException($"マクロ {name} の処理 {action} は実行できません");
                }
            }
            throw new COMException($"マクロ '{macro}' を実行できません。ブックにないか、マクロが無効です。");
        }

        static string Arg(object[] args, int i) =>
            args != null && i < args.Length ? Convert.ToString(args[i], CultureInfo.InvariantCulture) : throw new COMException("マクロの引数が足りません");

        /// <summary>Closes every book without saving.</summary>
        public void Quit()
        {
            foreach (var wb in open.ToArray()) wb.Close(false);
        }
    }

    public class Workbooks : IEnumerable
    {
        readonly Application app;
        internal Workbooks(Application app) { this.app = app; }

        public int Count => app.open.Count;

        public Workbook Open(string Filename)
        {
            var wb = new Workbook(app, Path.GetFullPath(Filename));
            app.open.Add(wb);
            return wb;
        }

        public IEnumerator GetEnumerator() => app.open.ToArray().GetEnumerator();
    }

    public class Workbook
    {
        readonly Application app;
        internal XLWorkbook Book;

        internal Workbook(Application app, string path)
        {
            this.app = app;
            if (!File.Exists(path)) throw new COMException($"'{path}' が見つかりません。");
            Book = Load(path);
            FullName = path;
        }

        // Read whole, so that the file itself stays free to be saved over.
        internal static XLWorkbook Load(string path) => new XLWorkbook(new MemoryStream(File.ReadAllBytes(path)));

        internal static byte[] Bytes(XLWorkbook book)
        {
            using (var ms = new MemoryStream())
            {
                book.SaveAs(ms);
                return ms.ToArray();
            }
        }

        public string FullName { get; private set; }
        public string Name => System.IO.Path.GetFileName(FullName);
        public string Path => System.IO.Path.GetDirectoryName(FullName);

        public void Save() => SaveAs(FullName);

        public void SaveAs(string Filename)
        {
            string path = System.IO.Path.GetFullPath(Filename);
            bool keepMacros = string.Equals(System.IO.Path.GetExtension(path), ".xlsm", StringComparison.OrdinalIgnoreCase);
            if (!keepMacros && Book.Worksheets.Count > 1 && Book.TryGetWorksheet("Macros", out var list)) list.Delete();
            File.WriteAllBytes(path, Bytes(Book));
            Book.Dispose();
            Book = Load(path);
            FullName = path;
        }

        public void Close(object SaveChanges = null)
        {
            if (SaveChanges is bool save && save) Save();
            Book.Dispose();
            app.open.Remove(this);
        }
    }

    /// <summary>The work of the macros that the project's macro books list.</summary>
    static class Macros
    {
        internal static void ConvertFromReport(string file, int pageRow, int startRow)
        {
            using (var book = Workbook.Load(file))
            {
                var sheets = book.Worksheets.ToList();
                var list = sheets[0];
                int next = (list.LastRowUsed()?.RowNumber() ?? 0) + 1;
                foreach (var page in sheets.Skip(1))
                {
                    int last = Math.Min(pageRow, page.LastRowUsed()?.RowNumber() ?? 0);
                    int lastCol = page.LastColumnUsed(XLCellsUsedOptions.All)?.ColumnNumber() ?? 1;
                    if (last >= startRow)
                    {
                        page.Range(startRow, 1, last, lastCol).CopyTo(list.Cell(next, 1));
                        next += last - startRow + 1;
                    }
                    page.Delete();
                }
                list.PageSetup.PrintAreas.Clear();
                string name = new string(Path.GetFileNameWithoutExtension(file).Select(c => "[]:*?/\\".IndexOf(c) >= 0 ? '_' : c).ToArray());
                list.Name = name.Length > 31 ? name.Substring(0, 31) : name;
                File.WriteAllBytes(file, Workbook.Bytes(book));
            }
        }

        internal static void ImportWorkText(Workbook wb, string workText, string topLeft)
        {
            var lines = File.ReadAllLines(workText, Encoding.GetEncoding("shift_jis"));
            var sheet = wb.Book.Worksheets.First(s => s.Name != "Macros");
            var at = sheet.Cell(topLeft).Address;
            for (int i = 1; i < lines.Length; i++)
            {
                var fields = lines[i].Split('\t');
                for (int j = 0; j < fields.Length; j++)
                    sheet.Cell(at.RowNumber + i - 1, at.ColumnNumber + j).Value = ToValue(fields[j]);
            }
            wb.SaveAs(lines[0]);
        }

        // Numbers become numbers, as Excel takes them; codes with a leading zero stay text.
        static XLCellValue ToValue(string field)
        {
            bool code = field.Length > 1 && field[0] == '0' && field[1] != '.';
            if (!code && decimal.TryParse(field, NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out var d))
                return (double)d;
            return field;
        }
    }
}
