// Stand-in for the outside Common library, written for this project from its callers:
// a trace log and a CSV writer.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;

namespace Common
{
    public static class Logger
    {
        public static void Trace(string text)
        {
            System.Diagnostics.Trace.WriteLine(DateTime.Now.ToString("HH:mm:ss ") + text);
        }
    }

    public static class CsvExport
    {
        /// <summary>The header line and one line per row; a value holding the separator, a quote or a line break is quoted.</summary>
        public static string Generate(List<List<string>> rows, string separator, string[] headers)
        {
            Func<IEnumerable<string>, string> line = values => string.Join(separator, values.Select(v =>
                v != null && (v.Contains(separator) || v.Contains("\"") || v.Contains("\n")) ? "\"" + v.Replace("\"", "\"\"") + "\"" : v));
            return string.Join("\r\n", new[] { line(headers) }.Concat(rows.Select(line))) + "\r\n";
        }

        /// <summary>
        /// Writes name.csv into the folder of the CsvFolder setting, else into the caller's folder,
        /// made if missing. An existing file is replaced only with overwrite. Returns the file's path, or null.
        /// </summary>
        public static string Save(string name, string csv, bool overwrite, string folder)
        {
            folder = ConfigurationManager.AppSettings["CsvFolder"] ?? folder;
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, name + ".csv");
            if (File.Exists(path) && !overwrite) return null;
            File.WriteAllText(path, csv);
            return path;
        }
    }
}
