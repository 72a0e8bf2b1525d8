// Stand-in for the printers: printing is a device that isn't rebuilt here. The installed printers are
// the list [Printer] Printers (comma-separated) of FkHb.ini next to the exes, and printing a report
// writes its pages as an .xlsx file into [Path] PrintDir (relative to the exe folder, default
// "print") and returns that file's path.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace AdvanceSoftware.VBReport8
{
    public static class PrintDevice
    {
        static string ExeDir => AppDomain.CurrentDomain.BaseDirectory;

        /// <summary>The installed printers, first the default one.</summary>
        public static string[] InstalledPrinters() =>
            Setting("Printer", "Printers").Split(',').Select(p => p.Trim()).Where(p => p != "").ToArray();

        /// <summary>The folder that printed files go to.</summary>
        public static string PrintDir => Path.Combine(ExeDir, Setting("Path", "PrintDir") is var d && d != "" ? d : "print");

        /// <summary>
        /// Prints the document on the printer (empty: the first installed one) and returns the path
        /// of the file written. A printer that isn't installed throws.
        /// </summary>
        public static string PrintToFile(ReportDocument document, string printerName)
        {
            var printers = InstalledPrinters();
            if (string.IsNullOrEmpty(printerName))
            {
                if (printers.Length == 0) throw new InvalidOperationException("プリンタがインストールされていません");
                printerName = printers[0];
            }
            else if (!printers.Contains(printerName, StringComparer.OrdinalIgnoreCase))
                throw new InvalidOperationException($"プリンタ {printerName} はインストールされていません");
            Directory.CreateDirectory(PrintDir);
            string path = Path.Combine(PrintDir, $"{Safe(document.Name)}_{Safe(printerName)}_{DateTime.Now:yyyyMMdd_HHmmss_fff}.xlsx");
            document.SaveAs(path);
            return path;
        }

        static string Safe(string name) =>
            new string((name ?? "").Select(c => Path.GetInvalidFileNameChars().Contains(c) || c == '\\' ? '_' : c).ToArray());

        /// <summary>A value of FkHb.ini (UTF-8, [Section] Key=Value); "" when missing.</summary>
        static string Setting(string section, string key)
        {
            string path = Path.Combine(ExeDir, "FkHb.ini"), current = null;
            if (!File.Exists(path)) return "";
            foreach (var raw in File.ReadAllLines(path))
            {
                var line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]")) current = line.Substring(1, line.Length - 2).Trim();
                else if (string.Equals(current, section, StringComparison.OrdinalIgnoreCase) && line.IndexOf('=') is var eq && eq > 0
                         && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                    return line.Substring(eq + 1).Trim();
            }
            return "";
        }
    }
}
