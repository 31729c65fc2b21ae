// Stands in for the Windows print spooler (winspool.drv) and the receipt, kitchen and report
// printers behind it: what would go to a printer is written as readable text, printer command
// codes (ESC/POS) removed, one file per document, to the folder WELSANEX_PRINTER_FOLDER (default
// the folder Printers inside the SQL Server stand-in's folder, WELSANEX_SQL_FOLDER, else
// Welsanex/SqlServer/Printers under the user's local application data).
// File name: <printer>_<document>_<yyyyMMdd-HHmmss-fff>.txt (printer: its name, else Printer<id>).
using System;
using System.IO;
using System.Linq;
using System.Text;

namespace Printers
{
    public static class Spooler
    {
        public const string FolderVariable = "WELSANEX_PRINTER_FOLDER";
        static readonly object writing = new object();

        public static string Folder
        {
            get
            {
                var folder = Environment.GetEnvironmentVariable(FolderVariable);
                if (string.IsNullOrWhiteSpace(folder))
                {
                    var sql = Environment.GetEnvironmentVariable("WELSANEX_SQL_FOLDER");
                    if (string.IsNullOrWhiteSpace(sql))
                        sql = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create), "Welsanex", "SqlServer");
                    folder = Path.Combine(sql, "Printers");
                }
                Directory.CreateDirectory(folder);
                return folder;
            }
        }

        /// <summary>Prints one document; true when it was written. commandsOnly: nothing to read is printed.</summary>
        public static bool Print(string printerName, int printerId, string documentName, string printText, bool commandsOnly)
        {
            if (commandsOnly) return true;
            var printer = string.IsNullOrWhiteSpace(printerName) ? "Printer" + printerId : printerName;
            var bad = Path.GetInvalidFileNameChars();
            string Clean(string s) => new string(s.Select(c => bad.Contains(c) || c == ' ' ? '-' : c).ToArray());
            lock (writing)
            {
                var name = Clean(printer) + "_" + Clean(documentName ?? "Document") + "_" + DateTime.Now.ToString("yyyyMMdd-HHmmss-fff");
                var path = Path.Combine(Folder, name + ".txt");
                for (var n = 2; File.Exists(path); n++) path = Path.Combine(Folder, name + "-" + n + ".txt");
                File.WriteAllText(path, Readable(printText ?? ""));
            }
            return true;
        }

        /// <summary>The text without the printer's command sequences (ESC, GS, FS, DLE and their parameters) and other control codes.</summary>
        public static string Readable(string text)
        {
            var s = new StringBuilder();
            for (var i = 0; i < text.Length; i++)
            {
                var c = text[i];
                char At(int k) => i + k < text.Length ? text[i + k] : '\0';
                if (c == '\u001b')
                {
                    var command = At(1);
                    if (command == '\u001d') i += 3;                          // ESC GS a n, ESC GS t n
                    else if (command == '\u001c') i += 4;                     // ESC FS p n m
                    else if ("@45m<2".IndexOf(command) >= 0) i += 1;          // no parameter
                    else if (command == 'i') i += 3;                          // ESC i n1 n2
                    else if (command == 'p') i += 4;                          // ESC p m t1 t2 (cash drawer)
                    else i += 2;                                              // ESC x n
                }
                else if (c == '\u001d')
                {
                    var command = At(1);
                    if (command == 'V') i += At(2) >= 'A' ? 3 : 2;            // cut
                    else if (command == 'L' || command == 'W') i += 3;
                    else if (command == '(') i += 3 + At(2) + 256 * At(3);
                    else if (command == 'k')
                    {
                        if (At(2) >= 'A') i += 3 + At(3);
                        else { i += 2; while (i + 1 < text.Length && text[i + 1] != '\0') i++; i++; }
                    }
                    else i += 2;                                              // GS x n
                }
                else if (c == '\u001c') i += At(1) == 'p' ? 3 : 1;            // FS p n m / FS x
                else if (c == '\u0010') i += 2;                                // DLE EOT n
                else if (c == '\r' && At(1) == '\n') continue;
                else if (c == '\r' || c == '\n' || c == '\t' || c >= ' ') s.Append(c == '\r' ? '\n' : c);
            }
            return s.ToString();
        }
    }
}
