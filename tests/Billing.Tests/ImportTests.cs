/*
 * Checks the imports that parse remittance and eligibility data and store it through
 * BillingManagerForm, MedicaidEligibility and RACache. RemittancePdfParserTests gives page texts
 * straight to the parser and needs no database. ImportTests reads sample files from a Data folder
 * beside the test assembly and saves them over one connection. It then compares the stored rows as
 * "|"-joined strings. Each ImportTests test starts and ends with Clean, which deletes the rows the
 * imports write and resets the static caches, so leftovers of one test cannot reach the next.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using X12N;
using Xunit;

namespace Billing.Tests
{
    public class RemittancePdfParserTests
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        [Fact]
        public void ReadsIssueDateClaimsAndErrorsFromPageTexts()
        {
            // Two pages are given. The first holds the issue date, a provider and a paid claim.
            // The second holds another provider, a claim with error codes, and the ERROR CODES
            // table that describes those codes.
            var parser = new RemittancePdfParser(new List<string> {
                "REMITTANCE ADVICE ISSUE DATE: 09/15/2015\nPROVIDER: IMPPROV01 HOME CARE\nICN MEDICAID FROM THRU PROC BILLED PAID\n9150002000001 IMP0001A 08/03/2015 08/03/2015 T1019 $1,100.00 $1,000.50\nPAGE 1",
                "PROVIDER: IMPPROV02\n9150002000002 IMP0002B 08/04/2015 08/05/2015 T1019 50.00 0.00 45,N130\nERROR CODES\n45 CHARGE EXCEEDS FEE SCHEDULE\nN130 CONSULT PLAN BENEFIT DOCUMENTS\nPAGE 2" });
            parser.Parse();
            Assert.Equal(new DateTime(2015, 9, 15), parser.IssueDate);
            // Amounts lose their "$" and thousands separators, so "$1,100.00" becomes 1100.00. The
            // paid claim gets status 1 and empty remarks. The zero-paid claim gets status 4 and
            // remarks "45,N130". Each claim takes the provider of its own page.
            Assert.Equal(new[] { "9150002000001 IMP0001A IMPPROV01 08/03/2015-08/03/2015 T1019 1100.00 1000.50 1 ", "9150002000002 IMP0002B IMPPROV02 08/04/2015-08/05/2015 T1019 50.00 0.00 4 45,N130" },
                parser.Claims.Select(c => string.Join(" ", c.ICN, c.MemberID, c.Provider, DTime.IntervalText(c.StartDate.Value, c.ThroughDate.Value), c.ProcedureCode,
                    c.Billed.ToString("0.00", Inv), c.Amount.ToString("0.00", Inv), c.Status, c.Remarks)));
            // Only the lines under ERROR CODES become errors; the "PAGE 2" footer does not.
            Assert.Equal(new[] { "45 CHARGE EXCEEDS FEE SCHEDULE", "N130 CONSULT PLAN BENEFIT DOCUMENTS" }, parser.Errors.Select(e => e.Code + " " + e.Description));
        }
    }

    /// <summary>The imports' saves on rows of Medicaid IDs "IMP...", error codes "IM9..." and remittances "import-...".</summary>
    [Collection("db")]
    public class ImportTests : IDisposable
    {
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        readonly IDbConnection conn = CMN.Adapt.Open;

        /// <summary>
        /// xUnit makes a new instance for each test and calls Dispose after it, so Clean runs both
        /// before and after every test.
        /// </summary>
        public ImportTests() { Clean(); }
        public void Dispose() { Clean(); }

        void Clean()
        {
            // Each entry supplies a table and its ID column, completed with like 'IMP%'. The
            // deletes are sent through DB.Select.
            foreach (var table in new[] { "remittancedetail where medicaid", "raline where medicaid", "all_claims where member", "medicaideligibility where member", "lockin where medicaid" })
                CMN.DB.Select("delete from billing." + table + " like 'IMP%'", conn);
            CMN.DB.Select("delete from billing.remittance where uid like 'import-%'", conn);
            CMN.DB.Select("delete from billing.raerror where code like 'IM9%'", conn);
            RACache.Reset();
            MedicaidEligibility.Reset();
            MedicaidEligibility.LockIn.Reset();
        }

        /// <summary>
        /// Sample files are read from Data under the test run's base directory, so they have to be
        /// copied to the build output.
        /// </summary>
        static string Data(string name) { return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", name)); }

        List<string> Rows(string query)
        {
            // Each row's values are joined by "|" in invariant culture. A value ending in "
            // 00:00:00" is reparsed and shortened to yyyy-MM-dd, so a date compares as
            // "2015-09-16".
            return CMN.DB.Select(query, conn).Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray.Select(v => Convert.ToString(v, Inv)).Select(v => v.EndsWith(" 00:00:00") ? DateTime.Parse(v, Inv).ToString("yyyy-MM-dd") : v))).ToList();
        }

        [Fact]
        public void Remittance835IsSavedAndItsLinesShowInTheRemittanceCache()
        {
            var parser = new X12Parser835(Data("import-remit.835"));
            parser.Parse();
            // SaveRemittance returns null when it succeeds and an error text when it fails, as the
            // next test relies on.
            Assert.Null(BillingManagerForm.SaveRemittance(conn, parser, "/files/import-remit.835"));
            var ra = Rows("select id, x12, radate, paid, chargedcount from billing.remittance where uid = 'import-remit.835'");
            // The remittance id is assigned on insert, so it is read first and then used in the
            // expected row and in the detail query.
            var id = ra.Single().Split('|')[0];
            // Expected: x12 1, the remittance date, 80 paid in total and chargedcount 2.
            Assert.Equal(id + "|1|2015-09-16|80|2", ra.Single());
            // One detail row per service line. Its CAS adjustments read as "GROUP-REASON amount",
            // the format that X12Segments.Adjustments builds.
            Assert.Equal(new[] { "IMP0001A|T1019|4|80|CO-45 20.00|N130", "IMP0002B|T1019|2|0|CO-29 50.00|" },
                Rows("select medicaid, procedurecode, units, paid, cas, remarks from billing.remittancedetail where remittanceid = " + id));
            // Each line is also copied to all_claims, with status 1 for the paid claim and 4 for
            // the denied one, both dated with the remittance date.
            Assert.Equal(new[] { "IMPPROV01|IMP0001A|9150001000001|2015-08-03|80|100|1|2015-09-16", "IMPPROV01|IMP0002B|9150001000002|2015-08-04|0|50|4|2015-09-16" },
                Rows("select provider, member, icn, startdate, amount, billed, status, radate from billing.all_claims where member like 'IMP%' order by icn"));

            // Validate over August loads the saved lines, so the two Get calls find them by date,
            // provider and Medicaid ID.
            RACache.Validate(conn, new DateTime(2015, 8, 1), new DateTime(2015, 8, 31));
            var paid = RACache.Get(new EventKey { Date = new DateTime(2015, 8, 3), Provider = "IMPPROV01", Medicaid = "IMP0001A" }).Single();
            var denied = RACache.Get(new EventKey { Date = new DateTime(2015, 8, 4), Provider = "IMPPROV01", Medicaid = "IMP0002B" }).Single();
            // EOB joins the CAS reason codes with the remark codes: "45,N130" for the paid line,
            // and "29" alone because the denied line has no remarks.
            Assert.Equal(new object[] { 80f, "45,N130", 0f, "29" }, new object[] { paid.Paid, paid.EOB, denied.Paid, denied.EOB });
            // A detail line without a service date reads as none.
            Assert.Null(new Claiming.RemittanceDetail { ServiceDate = null }.ServiceDate);
        }

        [Fact]
        public void FileThatIsNotAn835IsReportedAndNotSaved()
        {
            var parser = new X12Parser835(Data("sample.271"));
            parser.Parse();
            // A 271 file has a first ST of another transaction set. The save is expected to return
            // an error text and to write no remittance row.
            Assert.NotNull(BillingManagerForm.SaveRemittance(conn, parser, "import-not.835"));
            Assert.Empty(Rows("select id from billing.remittance where uid = 'import-not.835'"));
        }

        [Fact]
        public void RemittancePdfClaimsAndErrorsAreSaved()
        {
            // One page whose single claim paid 0.00 and carries the error code IM901. IM9 codes
            // are the range that Clean deletes.
            var parser = new RemittancePdfParser(new List<string> { "ISSUE DATE: 09/15/2015\nPROVIDER: IMPPROV01\n9150002000001 IMP0001A 08/03/2015 08/03/2015 T1019 100.00 0.00 IM901\nERROR CODES\nIM901 NOT AUTHORIZED" });
            parser.Parse();
            // The PDF overload takes the parsed claims with the issue date, which becomes the
            // radate below.
            Assert.Null(BillingManagerForm.SaveRemittance(conn, parser.Claims, parser.IssueDate.Value, "import-test.pdf"));
            Assert.Null(BillingManagerForm.SaveErrors(conn, parser.Errors));

            Assert.Equal("0|2015-09-15|0|1", Rows("select x12, radate, paid, chargedcount from billing.remittance where uid = 'import-test.pdf'").Single());
            // The claim is also stored as a remittance line, with its remarks as the EOB.
            Assert.Equal("9150002000001|2015-08-03|IMPPROV01|0|IM901|2015-09-15", Rows("select icn, servicedate, provider, paid, eob, radate from billing.raline where medicaid = 'IMP0001A'").Single());
            // With nothing paid, the stored claim has status 4.
            Assert.Equal("9150002000001|4|100|IM901", Rows("select icn, status, billed, remarks from billing.all_claims where member = 'IMP0001A'").Single());
            Assert.Equal("NOT AUTHORIZED", Rows("select description from billing.raerror where code = 'IM901'").Single());
        }

        /// <summary>What the 271 handler does with a file's text, without its file dialog and progress window.</summary>
        void Import271(string text)
        {
            var parser = new X12Parser271(text);
            parser.Parse();
            string error = "";
            // Loads the stored eligibility and lock-ins into their static caches first, because
            // the lock-in loop compares against FindLockIn.
            MedicaidEligibility.Load(conn);
            MedicaidEligibility.LockIn.Load(conn);
            // Every write goes into one transaction that is committed at the end. A failed
            // assertion leaves it uncommitted.
            var trans = sql.database.BeginTransaction(conn);
            foreach (var client in parser.Clients)
            {
                var lockin = client.LockIns.FirstOrDefault();
                var e = new MedicaidEligibility();
                e.set("address1", client.Address);
                // A ZIP longer than five characters is split after the fifth: "627010001" becomes
                // "62701-0001". Shorter ones are kept as they are.
                e.set("zip", client.Zip.Length > 5 ? client.Zip.Substring(0, 5) + "-" + client.Zip.Substring(5) : client.Zip);
                e.set("dob", new DTime(client.Birthday));
                e.set("member", client.Medicaid);
                // Only the first lock-in's Id is stored as the provider. A client without lock-ins
                // gets an empty string.
                e.set("provider", lockin == null ? "" : lockin.Id);
                e.set("codes", client.Codes);
                e.set("date", client.Date);
                Assert.True(e.Update(conn, trans, ref error), error);
            }
            foreach (var lockIn in parser.Clients.SelectMany(c => c.LockIns.Select(l => MedicaidEligibility.LockIn.From(c, l))).ToList())
            {
                var stored = MedicaidEligibility.LockIn.FindLockIn(lockIn.EffectiveDate, lockIn.Medicaid, lockIn.LockInType);
                // A stored lock-in on the same effective date with the same type and reference is
                // kept untouched. One that differs in either is deleted from both the database and
                // the cache before the new one is saved.
                if (stored != null && stored.EffectiveDate == lockIn.EffectiveDate)
                {
                    if (stored.LockInType == lockIn.LockInType && stored.ReferenceID == lockIn.ReferenceID) continue;
                    Assert.True(stored.DBDelete(conn, trans, ref error), error);
                    MedicaidEligibility.LockIn.Delete(stored);
                }
                // Reached when there is no stored lock-in on that date, or after a changed one was
                // removed. The new lock-in is saved and added to the cache.
                Assert.True(lockIn.DBSave(conn, trans, ref error), error);
                MedicaidEligibility.LockIn.Add(lockIn);
            }
            trans.Commit();
        }

        /// <summary>
        /// The id comes first, so tests can leave it out by cutting at the first "|".
        /// </summary>
        List<string> Eligibility() { return Rows("select id, member, date, address1, zip, dob, provider, codes from billing.medicaideligibility where member like 'IMP%' order by member"); }
        List<string> LockIns() { return Rows("select id, medicaid, type, reference, name, phone, effectivedate, enddate from billing.lockin where medicaid like 'IMP%'"); }

        [Fact]
        public void Eligibility271IsSavedAndASecondImportChangesNothing()
        {
            Import271(Data("import-elig.271"));
            var eligibility = Eligibility();
            var lockIns = LockIns();
            // Ids left out, IMP0001A has an address, the split nine-digit ZIP, its lock-in
            // provider and codes. IMP0002B has no address, provider or codes.
            Assert.Equal(new[] { "IMP0001A|2015-09-01|12 ELM ST|62701-0001|1950-03-15|1555555555|MEDICAID FULL", "IMP0002B|2015-09-01||62702|1962-11-07||" },
                eligibility.Select(r => r.Substring(r.IndexOf('|') + 1)));
            Assert.Equal("IMP0001A|SOURC - SOURCE|1555555555|BROWN, ALAN|5555551234|2015-02-01|2015-09-30", lockIns.Single().Substring(lockIns.Single().IndexOf('|') + 1));

            // Emptying the caches makes the second import reload from the database. It must then
            // find every row already stored and change none, ids included.
            MedicaidEligibility.Reset();
            MedicaidEligibility.LockIn.Reset();
            Import271(Data("import-elig.271"));
            Assert.Equal(eligibility, Eligibility());
            Assert.Equal(lockIns, LockIns());
        }

        [Fact]
        public void AChangedLockInOnTheSameDateReplacesTheStoredOne()
        {
            Import271(Data("import-elig.271"));
            var before = LockIns().Single();
            var eligibility = Eligibility();
            // A new lock-in reference and address on the same date make the stored lock-in differ.
            // The lock-in is replaced under a new id, while eligibility rows keep their ids and
            // take the new values.
            Import271(Data("import-elig.271").Replace("1555555555", "1666666666").Replace("12 ELM ST", "14 ELM ST"));
            var after = LockIns().Single();
            Assert.NotEqual(before.Split('|')[0], after.Split('|')[0]);
            Assert.Equal("IMP0001A|SOURC - SOURCE|1666666666|BROWN, ALAN|5555551234|2015-02-01|2015-09-30", after.Substring(after.IndexOf('|') + 1));
            Assert.Equal(eligibility.Select(r => r.Replace("12 ELM ST", "14 ELM ST").Replace("1555555555", "1666666666")), Eligibility());
            // The cache also holds the replacement, whose To gives the new reference.
            Assert.Equal("1666666666", MedicaidEligibility.LockIn.FindLockIn(new DateTime(2015, 9, 1), "IMP0001A", "SOURC - SOURCE").To);
        }
    }
}
