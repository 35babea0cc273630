using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;

namespace Billing
{
    /// <summary>
    /// Reads the issue date, claims and error codes of a remittance advice PDF from its page texts.
    /// </summary>
    // The layout it reads, one text line at a time (words joined by single spaces, pages in order):
    //   "... ISSUE DATE: 09/15/2015 ..."  the remittance's issue date (the first one found)
    //   "PROVIDER: 1987654321 ..."        the provider of the claim lines below it
    //   "<ICN> <Medicaid> <from> <thru> <procedure> <billed> <paid> [<code>,<code>...]"
    //                                     one claim: ICN in digits, dates MM/dd/yyyy, amounts as 1,234.50
    //                                     or $1,234.50; paid above 0 is X12 claim status 1, else 4 (denied)
    //   "ERROR CODES"                     the lines below it that read "<code> <description>", with a code
    //                                     such as 45 or N130, are the error codes, up to the next claim or PROVIDER line
    // Any other line (titles, column headings, totals, page numbers) is skipped.
    public class RemittancePdfParser
    {
        private static readonly Regex issue = new Regex(@"ISSUE DATE:? (\d\d/\d\d/\d{4})"), provider = new Regex(@"^PROVIDER:? (\S+)"),
            claim = new Regex(@"^(\d+) (\S+) (\d\d/\d\d/\d{4}) (\d\d/\d\d/\d{4}) (\S+) \$?([\d,]+\.\d\d) \$?([\d,]+\.\d\d)(?: (.+))?$"),
            error = new Regex(@"^([A-Z]{0,2}\d{1,4}) (.+)$");
        private readonly List<string> pages_;

        public RemittancePdfParser(List<string> pages) { pages_ = pages; }

        public List<RAClaim> Claims = new List<RAClaim>();
        public DateTime? IssueDate = null;
        public List<Claiming.RAError> Errors = new List<Claiming.RAError>();

        public void Parse()
        {
            string prov = "";
            bool errors = false;
            foreach (var line in pages_.SelectMany(p => p.Split('\n')).Select(l => l.Trim()))
            {
                Match m;
                if (IssueDate == null && (m = issue.Match(line)).Success) IssueDate = Date(m.Groups[1].Value);
                else if ((m = provider.Match(line)).Success) { prov = m.Groups[1].Value; errors = false; }
                else if ((m = claim.Match(line)).Success)
                {
                    errors = false;
                    float paid = Amount(m.Groups[7].Value);
                    Claims.Add(new RAClaim
                    {
                        ICN = long.Parse(m.Groups[1].Value), MemberID = m.Groups[2].Value, Provider = prov,
                        StartDate = Date(m.Groups[3].Value), ThroughDate = Date(m.Groups[4].Value), ProcedureCode = m.Groups[5].Value,
                        Billed = Amount(m.Groups[6].Value), Amount = paid, Status = paid > 0 ? "1" : "4",
                        Remarks = string.Join(",", m.Groups[8].Value.Split(new[] { ',', ' ' }, StringSplitOptions.RemoveEmptyEntries))
                    });
                }
                else if (line == "ERROR CODES") errors = true;
                else if (errors && (m = error.Match(line)).Success) Errors.Add(new Claiming.RAError { Code = m.Groups[1].Value, Description = m.Groups[2].Value });
            }
        }

        private static DateTime Date(string text) { return DateTime.ParseExact(text, "MM/dd/yyyy", CultureInfo.InvariantCulture); }
        private static float Amount(string text) { return float.Parse(text.Replace(",", ""), CultureInfo.InvariantCulture); }
    }
}
