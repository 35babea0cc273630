/*
 * Turns imported remittance data into database rows and shows the user what failed. The form's
 * instance methods pass the form's connection to static savers and show any returned error in a
 * message box. Each remittance saver builds the same four sets from its input: one Remittance
 * header, its detail rows, RALine rows and RAClaim rows. It then hands them to Save, which writes
 * them in one transaction and keeps all or none. SaveErrors merges error codes into the stored
 * table in its own transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Claiming;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Billing.Tests")]

namespace Billing
{
    /// <summary>
    /// The imports' saves: a remittance (835 or PDF) becomes one Remittance with its detail lines,
    /// the RALine rows that RACache reads and the RAClaim rows of billing.all_claims, in one
    /// transaction. The form's methods show what failed; the static ones do the work.
    /// </summary>
    public partial class BillingManagerForm
    {
        /// <summary>The texts of the files chosen in openFile, by file name; empty where none was chosen.</summary>
        private Dictionary<string, string> PreParseFiles(string extension)
        {
            var texts = new Dictionary<string, string>();
            // The dialog's own filter is kept here and put back at the end, so this method's
            // filter does not stay on the shared dialog.
            string filter = openFile.Filter;
            // With "835" as the extension, the first entry lists only *.835 files and the second
            // lists all files.
            openFile.Filter = string.Format("X12 {0} files (*.{0})|*.{0}|All files (*.*)|*.*", extension);
            openFile.FilterIndex = 1;
            openFile.Multiselect = true;
            // On cancel the dictionary stays empty. Otherwise each chosen file is read whole,
            // keyed by its full path.
            if (openFile.ShowDialog() == DialogResult.OK)
                foreach (var fileName in openFile.FileNames) texts[fileName] = File.ReadAllText(fileName);
            openFile.Filter = filter;
            return texts;
        }

        /// <summary>
        /// These wrappers bind the form's connection. Report stays silent on a null result, so
        /// success shows nothing.
        /// </summary>
        private void SaveRemittance(X12N.X12Parser835 parser, string fileName) { Report(SaveRemittance(conn, parser, fileName), fileName); }
        private void SaveRemittance(List<RAClaim> claims, DateTime issueDate, string fileName) { Report(SaveRemittance(conn, claims, issueDate, fileName), fileName); }
        private void SaveErrors(List<RAError> errors) { Report(SaveErrors(conn, errors), "Remittance errors"); }

        private static void Report(string error, string what)
        {
            if (error != null) MessageBox.Show(what + ": " + error, "Import", MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>Saves a parsed 835; the error, or null once saved. A file that is not an 835 (no payment date) is not saved.</summary>
        internal static string SaveRemittance(IDbConnection conn, X12N.X12Parser835 parser, string fileName)
        {
            // Returns before any row is built, so no transaction is opened for a non-835 file.
            if (parser.PaymentDate == null) return "not an X12 835 remittance advice; nothing was saved";
            var date = parser.PaymentDate.Value;
            // Flattens claims to (claim, line) pairs. A claim with no lines adds its charge to
            // Charged below but adds nothing to the counts. For example, claims with 3 and 1 lines
            // give ChargedCount 4.
            var all = parser.Claims.SelectMany(c => c.Lines.Select(l => new { c, l })).ToList();
            // PaidCount counts service lines with a positive payment, not claims. UID is the file
            // name without its folder.
            var ra = new Remittance { X12 = true, UID = Path.GetFileName(fileName), Date = date, Paid = parser.TotalPaid, Charged = parser.Claims.Sum(c => c.Charged), PaidCount = all.Count(x => x.l.Paid > 0), ChargedCount = all.Count };
            // One detail per service line, with the claim's fields repeated on each. CAS joins the
            // claim's adjustments before the line's and skips empty ones.
            var details = all.Select(x => new RemittanceDetail
            {
                Status = Number(x.c.Status), ControlNumber = x.c.ControlNumber, TrackNumber = x.c.ICN, Medicaid = x.c.Medicaid, Provider = x.c.Provider, MOA = x.c.Remarks,
                ProcedureCode = x.l.ProcedureCode, Modifier = x.l.Modifier, OriginalProcedureCode = x.l.OriginalProcedureCode, OriginalModifier = x.l.OriginalModifier,
                Units = x.l.Units, Originalunits = x.l.OriginalUnits, Charged = x.l.Charged, Paid = x.l.Paid, ServiceDate = x.l.ServiceDate,
                LineControl = x.l.LineControl, CAS = Join(x.c.CAS, x.l.CAS), Remarks = x.l.Remarks
            }).ToList();
            // A non-numeric payer ICN becomes 0 here. EOB keeps only the distinct codes that Codes
            // pulls from claim and line adjustments and remarks.
            var lines = all.Select(x => new RALine
            {
                ICN = (ulong)ICN(x.c.ICN), ServiceDate = x.l.ServiceDate, Provider = x.c.Provider, Medicaid = x.c.Medicaid, Proc = x.l.ProcedureCode, Units = x.l.Units,
                Charged = x.l.Charged, Paid = x.l.Paid, EOB = Codes(x.c.CAS, x.l.CAS, x.c.Remarks, x.l.Remarks), RaDate = date
            }).ToList();
            // ThroughDate is the latest line date. It falls back to the claim's date when no line
            // has one, since Max over no dates gives null. ProcedureCode is the first line's, or
            // null for a claim without lines.
            var claims = parser.Claims.Select(c => new RAClaim
            {
                Provider = c.Provider, MemberID = c.Medicaid, ICN = ICN(c.ICN), StartDate = c.ServiceDate, ThroughDate = c.Lines.Max(l => l.ServiceDate) ?? c.ServiceDate,
                Amount = c.Paid, Billed = c.Charged, Status = c.Status, RaDate = date, Remarks = c.Remarks, ClaimAdjustmentRemarks = Join(new[] { c.CAS }.Concat(c.Lines.Select(l => l.CAS)).ToArray()),
                LQRemarks = Join(c.Lines.Select(l => l.Remarks).ToArray()), ProcedureCode = c.Lines.Select(l => l.ProcedureCode).FirstOrDefault()
            }).ToList();
            // Header, details, lines and claims are saved together, so a failure leaves none of
            // this file stored.
            return Save(conn, ra, details, lines, claims);
        }

        /// <summary>Saves the claims of a remittance PDF, one service line each; the error, or null once saved.</summary>
        internal static string SaveRemittance(IDbConnection conn, List<RAClaim> claims, DateTime issueDate, string fileName)
        {
            // Sets the issue date on the caller's own claim objects, so the RAClaim rows saved
            // below carry it.
            claims.ForEach(c => c.RaDate = issueDate);
            // Each PDF claim is one service line, so the counts here are claim counts.
            var ra = new Remittance { X12 = false, UID = Path.GetFileName(fileName), Date = issueDate, Paid = claims.Sum(c => c.Amount), Charged = claims.Sum(c => c.Billed), PaidCount = claims.Count(c => c.Amount > 0), ChargedCount = claims.Count };
            // Requires StartDate on every claim; the PDF parser always sets it from the claim
            // line's date.
            var details = claims.Select(c => new RemittanceDetail
            {
                Status = Number(c.Status), TrackNumber = c.ICN.ToString(), Medicaid = c.MemberID, Provider = c.Provider, ProcedureCode = c.ProcedureCode,
                Charged = c.Billed, Paid = c.Amount, ServiceDate = c.StartDate.Value, Remarks = c.Remarks
            }).ToList();
            // Remarks go into EOB as they are, without passing through Codes.
            var lines = claims.Select(c => new RALine
            {
                ICN = (ulong)c.ICN, ServiceDate = c.StartDate, Provider = c.Provider, Medicaid = c.MemberID, Proc = c.ProcedureCode,
                Charged = c.Billed, Paid = c.Amount, EOB = c.Remarks, RaDate = issueDate
            }).ToList();
            return Save(conn, ra, details, lines, claims);
        }

        /// <summary>Saves error codes with their descriptions: new codes are added, changed descriptions replaced; the error, or null.</summary>
        internal static string SaveErrors(IDbConnection conn, List<RAError> errors)
        {
            // Reads every stored code so that each incoming one can be compared by code.
            var stored = new RAError.List_t();
            RAError.LoadList(CMN.DB.Select("select * from " + RAError.DBTable, conn), stored);
            // Where the table holds a code twice, only the first stored row is compared and
            // updated.
            var byCode = stored.GroupBy(e => e.Code).ToDictionary(g => g.Key, g => g.First());
            string error = "";
            var trans = sql.database.BeginTransaction(conn);
            foreach (var e in errors)
            {
                RAError old;
                // An unchanged description is skipped. A changed one takes the stored row's id, so
                // that row is replaced instead of a new one being added.
                if (byCode.TryGetValue(e.Code, out old))
                {
                    if (old.Description == e.Description) continue;
                    e.set("id", old.Id);
                }
                // The first failed save rolls back every earlier save of this call and returns its
                // message. An empty list commits an empty transaction and returns null.
                if (!e.DBSave(conn, trans, ref error)) { trans.Rollback(); return error; }
                // Later entries of the same list compare against this one. A repeated "45" with
                // the same description is skipped; with a new description it replaces this row.
                byCode[e.Code] = e;
            }
            trans.Commit();
            return null;
        }

        /// <summary>
        /// The order matters: the header is saved first because every detail needs its Id. Each
        /// &amp;&amp; and All stops at the first failed save, and the rollback then discards the
        /// header too. Empty lists count as saved.
        /// </summary>
        private static string Save(IDbConnection conn, Remittance ra, List<RemittanceDetail> details, List<RALine> lines, List<RAClaim> claims)
        {
            string error = "";
            var trans = sql.database.BeginTransaction(conn);
            bool ok = ra.DBSave(conn, trans, ref error)
                && details.All(d => { d.RemittanceId = (int)ra.Id; return d.DBSave(conn, trans, ref error); })
                && lines.All(l => l.DBSave(conn, trans, ref error))
                && claims.All(c => c.DBSave(conn, trans, ref error));
            if (ok) trans.Commit(); else trans.Rollback();
            return ok ? null : error;
        }

        /// <summary>
        /// TryParse leaves 0 on failure, so an empty or non-numeric status is saved as 0.
        /// </summary>
        private static int Number(string text) { int n; int.TryParse(text, out n); return n; }
        /// <summary>The ICN as a number; 0 where the payer's is not one.</summary>
        private static long ICN(string text) { long n; long.TryParse(text, out n); return n; }
        /// <summary>
        /// Skips null and empty parts. For example, "CO-45 19.50", null and "N130" give "CO-45
        /// 19.50,N130".
        /// </summary>
        private static string Join(params string[] lists) { return string.Join(",", lists.Where(s => !string.IsNullOrEmpty(s))); }
        /// <summary>The codes of CAS adjustments ("CO-45 19.50" gives 45) and remarks, distinct, as RALine.EOB holds them.</summary>
        private static string Codes(params string[] lists)
        {
            // Each comma part is trimmed and cut at its first space, then everything up to the
            // first dash is dropped; with no dash, IndexOf gives -1 and the whole code is kept.
            // For example, "CO-45 19.50, PR-2 10.00" and "N130" give "45,2,N130", with empty and
            // repeated codes dropped in first-seen order.
            return string.Join(",", lists.SelectMany(l => (l ?? "").Split(',')).Select(c => c.Trim().Split(' ')[0]).Select(c => c.Substring(c.IndexOf('-') + 1)).Where(c => c.Length > 0).Distinct());
        }
    }
}
