// Stand-in for outside code, written for this project: the two iTextSharp 5 members that the
// remittance PDF import calls (a reader that opens a file and counts its pages, and a page text
// extractor). iTextSharp 5 is not served here, so this facade hands the work on to PdfPig.
using System;
using System.Collections.Generic;
using System.Linq;
using UglyToad.PdfPig;
using UglyToad.PdfPig.Content;

namespace iTextSharp.text.pdf
{
    /// <summary>An open PDF file; pages are numbered from 1.</summary>
    public class PdfReader : IDisposable
    {
        internal PdfDocument Document { get; private set; }

        public PdfReader(string fileName) { Document = PdfDocument.Open(fileName); }

        public int NumberOfPages { get { return Document.NumberOfPages; } }

        public void Close()
        {
            if (Document != null) Document.Dispose();
            Document = null;
        }

        public void Dispose() { Close(); }
    }
}

namespace iTextSharp.text.pdf.parser
{
    public static class PdfTextExtractor
    {
        // Words whose baselines differ by no more than this many points share a line.
        const double LineTolerance = 2.0;

        /// <summary>
        /// The page's text: words grouped into lines by baseline, lines from top to bottom, words
        /// from left to right, joined by a space within a line and by "\n" between lines.
        /// </summary>
        public static string GetTextFromPage(PdfReader reader, int page)
        {
            if (reader.Document == null) throw new ObjectDisposedException("PdfReader");
            var words = reader.Document.GetPage(page).GetWords()
                .Where(w => !string.IsNullOrWhiteSpace(w.Text))
                .OrderByDescending(Baseline).ThenBy(w => w.BoundingBox.Left);
            var lines = new List<List<Word>>();
            double lineY = double.NaN;
            foreach (Word w in words)
            {
                double y = Baseline(w);
                if (lines.Count == 0 || Math.Abs(lineY - y) > LineTolerance)
                {
                    lines.Add(new List<Word>());
                    lineY = y;
                }
                lines[lines.Count - 1].Add(w);
            }
            return string.Join("\n", lines.Select(l =>
                string.Join(" ", l.OrderBy(w => w.BoundingBox.Left).Select(w => w.Text))));
        }

        static double Baseline(Word w)
        {
            return w.Letters.Count > 0 ? w.Letters[0].StartBaseLine.Y : w.BoundingBox.Bottom;
        }
    }
}
