using System;
using System.IO;
using iTextSharp.text.pdf;
using iTextSharp.text.pdf.parser;
using Xunit;

namespace Billing.Tests
{
    public class PdfTextTests
    {
        [Fact]
        public void ExtractsLinesTopToBottomAndWordsLeftToRight()
        {
            // The sample draws its lines out of order, and a line's right part before its left part.
            string file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "remittance-sample.pdf");
            var reader = new PdfReader(file);
            Assert.Equal(1, reader.NumberOfPages);
            Assert.Equal("REMITTANCE ADVICE Date: 09/01/2015\nClaim 123456 John Doe\nPaid Amount: $12.34",
                PdfTextExtractor.GetTextFromPage(reader, 1));
            reader.Close();
        }
    }
}
