// Stand-in for the outside X12N library, written for this project: splits an X12 interchange
// into segments and elements with the separators that its ISA header declares.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace X12N
{
    internal class X12Segments
    {
        public readonly List<string[]> Segments = new List<string[]>();
        public readonly char ComponentSeparator;

        X12Segments(string text, int isa)
        {
            char element = text[isa + 3];
            ComponentSeparator = text[isa + 104];
            char terminator = text[isa + 105];
            foreach (var raw in text.Substring(isa).Split(terminator))
            {
                var segment = raw.Trim('\r', '\n', ' ', '\t');
                if (segment.Length > 0)
                    Segments.Add(segment.Split(element));
            }
        }

        // Null when the text has no ISA header or its first ST is not of the given transaction set.
        public static X12Segments Read(string text, string transaction)
        {
            int isa = text == null ? -1 : text.IndexOf("ISA", StringComparison.Ordinal);
            if (isa < 0 || text.Length < isa + 106)
                return null;
            var x12 = new X12Segments(text, isa);
            var st = x12.Segments.FirstOrDefault(s => s[0] == "ST");
            return st != null && Get(st, 1) == transaction ? x12 : null;
        }

        public string[] Components(string value)
        {
            return value.Split(ComponentSeparator);
        }

        public static string Get(string[] values, int index)
        {
            return index < values.Length ? values[index] : "";
        }

        public static float Amount(string value)
        {
            float amount;
            return float.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out amount) ? amount : 0;
        }

        public static string AmountText(float amount)
        {
            return amount.ToString("0.00", CultureInfo.InvariantCulture);
        }

        public static DateTime? Date(string value)
        {
            DateTime date;
            return DateTime.TryParseExact(value, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, out date) ? date : (DateTime?)null;
        }

        // A DTP or DTM value: D8 "CCYYMMDD" gives only a start, RD8 "CCYYMMDD-CCYYMMDD" both ends.
        public static Tuple<DateTime?, DateTime?> Range(string format, string value)
        {
            var parts = value.Split('-');
            if (format == "RD8" && parts.Length == 2)
                return Tuple.Create(Date(parts[0]), Date(parts[1]));
            return Tuple.Create(Date(value), (DateTime?)null);
        }

        // CAS groups as "GROUP-REASON amount", joined by ",": CAS01 group, then reason/amount/quantity triples.
        public static string Adjustments(string[] cas)
        {
            var list = new List<string>();
            for (int i = 2; i < cas.Length; i += 3)
                if (cas[i].Length > 0)
                    list.Add(Get(cas, 1) + "-" + cas[i] + " " + AmountText(Amount(Get(cas, i + 1))));
            return string.Join(",", list);
        }

        public static string Join(string first, string second)
        {
            return string.Join(",", new[] { first, second }.Where(s => !string.IsNullOrEmpty(s)));
        }
    }
}
