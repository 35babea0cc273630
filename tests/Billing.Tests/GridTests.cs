/*
 * Exercises the service and remittance caches and the billing manager form against database rows.
 * Db.Run turns positional values into parameters named @p0, @p1 and so on, and fails the test with
 * the database's error text when a statement fails. ServiceCacheTests drives ServiceCache.Storage
 * through a recording loader and needs no database. RACacheTests and GridTests first seed rows
 * under Medicaid IDs starting with GRD. They then reset the static caches so that the next read
 * reaches the database, and check what the caches and the grid return. Tests in the "db"
 * collection are not run in parallel with each other.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Billing;
using CMN;
using Xunit;

namespace Billing.Tests
{
    static class Db
    {
        public static void Run(string sql, params object[] values)
        {
            string error = "";
            var args = new Dictionary<string, object>();
            for (int i = 0; i < values.Length; i++) args["@p" + i] = values[i];
            Assert.True(new sql.http_db().Execute(sql, args, ref error), error);
        }
    }

    public class ServiceCacheTests
    {
        /// <summary>
        /// Builds one service row for provider P1 and procedure s5101 on the given day, under the
        /// given Medicaid ID.
        /// </summary>
        static Service Row(DateTime date, string medicaid)
        {
            var s = new Service();
            s.set("servicedate", date); s.set("provider", "P1"); s.set("medicaid", medicaid); s.set("proc", "s5101");
            return s;
        }

        [Fact]
        public void ValidateLoadsMissingDaysInChunksOnce()
        {
            var calls = new List<string>();
            // The loader records each requested span as "fromDay-toDay" and returns three rows
            // dated the span's first day, one of them under "Private Pay".
            var storage = new ServiceCache.Storage(new Service.Loader("test", (db, from, to, conn, p, m) =>
            {
                calls.Add(from.Day + "-" + to.Day);
                return new List<Service> { Row(from, "A"), Row(from, "B"), Row(from, "Private Pay") };
            }));
            var first = new DateTime(2030, 1, 1);
            // Seventy days from 2030-01-01 runs through March 11. Validate returns true here
            // because it had days to load.
            Assert.True(storage.Validate(null, first, first.AddDays(69)));
            // Loads come in spans of at most 31 days: Jan 1–31, then Feb 1–Mar 3 (logged as "1-3"
            // because only day numbers are recorded), then the remaining Mar 4–11, for 31 + 31 + 8
            // = 70 days.
            Assert.Equal(new[] { "1-31", "1-3", "4-11" }, calls);
            // A second Validate over the same days loads nothing, returns false and leaves the
            // call count at three.
            Assert.False(storage.Validate(null, first, first.AddDays(69)));
            Assert.Equal(3, calls.Count);

            // The filter "A;Z" keeps only Medicaid A, since no row has Z.
            Assert.Equal(new[] { "A" }, storage.Get(first, first.AddDays(69), null, "A;Z").Keys.Select(k => k.Medicaid).Distinct());
            // Three loads each returned three rows, yet only six keys remain: A and B on each of
            // the three start days. So the "Private Pay" rows are expected to be left out.
            Assert.Equal(6, storage.Keys.Count);
        }
    }

    [Collection("db")]
    public class RACacheTests
    {
        [Fact]
        public void RecentLinesJoinTheirErrorsAndSkipIcnsAlreadyPaid()
        {
            var day = new DateTime(2031, 3, 5);
            // Deleting first keeps rows left by an earlier run out of the sums below.
            Db.Run("delete from billing.raline where medicaid='GRD1'; delete from kdcbilling.recent_raline where medicaid='GRD1'; delete from kdcbilling.claim_error where icn in (71,72)");
            // ICN 71 is stored both as a paid line and as a recent line. ICN 72 exists only as a
            // recent line, with two claim errors.
            Db.Run("insert into billing.raline (icn, servicedate, provider, medicaid, paid) values (71, @p0, 'P1', 'GRD1', 10)", day);
            Db.Run("insert into kdcbilling.recent_raline (icn, servicedate, provider, medicaid, paid) values (71, @p0, 'P1', 'GRD1', 10), (72, @p0, 'P1', 'GRD1', 5)", day);
            Db.Run("insert into kdcbilling.claim_error (icn, servicedate, code, description) values (72, @p0, 'B7', 'x'), (72, @p0, '16', 'y')", day);
            // Both static caches are emptied so that Validate reads the seeded rows rather than
            // entries left by other tests.
            RACache.Reset(); RACache.ResetRecent();
            RACache.Validate(Adapt.Open, day, day);

            var key = new EventKey { Date = day, Provider = "P1", Medicaid = "GRD1" };
            var lines = RACache.Get(key);
            // ICN 71 appears once although both tables hold it, so the recent copy of an already
            // paid ICN is skipped. ICN 72 comes from the recent table alone.
            Assert.Equal(new ulong[] { 71, 72 }, lines.Select(l => l.ICN));
            // The two claim_error codes of ICN 72 become its EOB, joined by a comma.
            Assert.Equal("B7,16", lines[1].EOB);

            // Reading the key again and resetting the regular cache keeps the recent payment.
            RACache.Get(key);
            RACache.Reset();
            RACache.Validate(Adapt.Open, day, day);
            // After only the regular cache is reset and validated, the total is still 10 + 5 = 15.
            Assert.Equal(15, RACache.Get(key).Sum(l => l.Paid));

            // The day's lines of every provider, read twice, leave both caches as they were.
            Assert.Equal(new ulong[] { 71, 71, 72 }, RACache.Get(day, "", "GRD1")[key].Select(l => l.ICN));
            // A repeated day read is expected to return the same three lines, not more.
            Assert.Equal(3, RACache.Get(day, "", "GRD1")[key].Count);
            Assert.Equal(15, RACache.Get(key).Sum(l => l.Paid));
        }
    }

    [Collection("db")]
    public class GridTests
    {
        /// <summary>
        /// The seeded services fall on Day and Day + 1, inside the Day to Day + 2 range that Open
        /// sets.
        /// </summary>
        static readonly DateTime Day = new DateTime(2032, 6, 1);

        static T Field<T>(Form form, string name)
        {
            // Reads a private instance field by reflection. A wrong name makes GetField return
            // null, and the GetValue call then throws NullReferenceException.
            return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }

        static BillingManagerForm Open()
        {
            // The date range is set before Show, so the form is first shown with Day through Day +
            // 2.
            var form = new BillingManagerForm();
            Field<DateTimePicker>(form, "dtpFrom").Value = Day;
            Field<DateTimePicker>(form, "dtpTo").Value = Day.AddDays(2);
            form.Show();
            return form;
        }

        static string[] Row(DataGridView grid, int i)
        {
            // Skips the check box column, so Row(...)[i] is Cells[i + 1]. Convert.ToString turns
            // null cell values into empty strings.
            return grid.Rows[i].Cells.Cast<DataGridViewCell>().Skip(1).Select(c => Convert.ToString(c.Value)).ToArray();
        }

        public GridTests()
        {
            // Runs before each test. It removes every GRD row and the G1 and G2 codes, so that a
            // failed earlier run cannot leave extra rows.
            Db.Run("delete from billing.service where medicaid like 'GRD%'; delete from billing.client where medicaid like 'GRD%'; delete from billing.raline where medicaid like 'GRD%'");
            Db.Run("delete from billing.paprovider where MemberId like 'GRD%'; delete from billing.icd10 where code in ('G1','G2')");
            // GRD2 has an S5102 service on Day. GRD3 and GRD4 have T1019 services on Day + 1, and
            // GRD4's has status 1 where the others have 2. GRD4 gets no client row.
            Db.Run("insert into billing.service (servicedate, provider, medicaid, proc, units, level, status) values (@p0,'P1','GRD2','s5102',1,1,2), (@p1,'P1','GRD3','t1019',12,0,2), (@p1,'P1','GRD4','t1019',4,0,1)", Day, Day.AddDays(1));
            Db.Run("insert into billing.client (medicaid, lastname, firstname, icd10) values ('GRD2','DOE','ANN','G1, G2'), ('GRD3','ROE','BEN','')");
            Db.Run("insert into billing.icd10 (code, name, billable) values ('G1','Gout',1), ('G2','Goiter',1)");
            // GRD3's service day has a remittance line with nothing paid and EOB B7.
            Db.Run("insert into billing.raline (icn, servicedate, provider, medicaid, paid, eob, radate) values (81, @p0, 'P1', 'GRD3', 0, 'B7', @p0)", Day.AddDays(1));
            Db.Run("insert into billing.paprovider (MemberId, PANumber, Codes, StartDate, EndDate) values ('GRD2', 'PA9', 'S5102-TF', @p0, @p0)", Day);
            ServiceCache.Reset(); RACache.Reset(); Claiming.PAProvider.Reset();
            // Clears ICD10's private static all_ field, as the Reset calls above do for the other
            // caches.
            typeof(ICD10).GetField("all_", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
        }

        [Fact]
        public void GridShowsOneLinePerDayProviderAndMedicaid()
        {
            using (var form = Open())
            {
                var grid = Field<DataGridView>(form, "gvServices");
                // One row for each distinct day, provider and Medicaid ID among the three
                // services.
                Assert.Equal(3, grid.Rows.Count);
                // The columns after the check box are name, Medicaid, date, provider, procedure,
                // units, amount, paid, status, PA, diagnoses and errors. The PA9 row covers Day
                // and S5102, so it shows with its range.
                Assert.Equal(new[] { "DOE, ANN", "GRD2", "06/01/2032", "P1", "S5102", "1", "$50.45", "$0", "Available for Billing - Never was billed", "PA9 06/01/2032-06/01/2032", "+ G1 Gout; + G2 Goiter", "" }, Row(grid, 0));
                // Twelve T1019 units are priced at $53.88, and the zero-paid B7 line makes the
                // service a rebill. Only the first eleven columns are compared exactly; the error
                // column is checked by its prefix on the next line.
                Assert.Equal(new[] { "ROE, BEN", "GRD3", "06/02/2032", "P1", "T1019", "12", "$53.88", "$0", "Available for Billing - Rebill", "", "", "B7 Provider not certified" }.Take(11), Row(grid, 1).Take(11));
                Assert.StartsWith("B7", Row(grid, 1)[11]);
                Assert.Equal("NoServices", Row(grid, 2)[8]);

                // Setting the filter refilters the grid, and the space after the comma does not
                // stop GRD4 from matching.
                Field<TextBox>(form, "teMedicaidFilter").Text = "GRD3, GRD4";
                Assert.Equal(new[] { "GRD3", "GRD4" }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[2].Value));
                // A range a year earlier holds no seeded services, so the grid empties.
                Field<DateTimePicker>(form, "dtpFrom").Value = Day.AddYears(-1);
                Field<DateTimePicker>(form, "dtpTo").Value = Day.AddYears(-1);
                Assert.Equal(0, grid.Rows.Count);
            }
        }

        [Fact]
        public void SelectionCopyAndNonBillableButtonsWorkOnCheckedLines()
        {
            using (var form = Open())
            {
                var grid = Field<DataGridView>(form, "gvServices");
                // Makes row 1 current. Checking Select Down then marks it and the row below, while
                // row 0 stays unchecked (null).
                grid.CurrentCell = grid.Rows[1].Cells[1];
                Field<CheckBox>(form, "chkSelectDown").Checked = true;
                Assert.Equal(new object[] { null, true, true }, grid.Rows.Cast<DataGridViewRow>().Select(r => r.Cells[0].Value));
                // Select Up then marks the row above as well, so all three are checked.
                Field<CheckBox>(form, "chkSelectUp").Checked = true;
                Assert.True(grid.Rows.Cast<DataGridViewRow>().All(r => true.Equals(r.Cells[0].Value)));

                // The expected result is that G1, and not G2, is marked non-billable, both in the
                // grid text and in the ICD10 lookup.
                Field<Button>(form, "button41").PerformClick();
                Assert.Equal("+ G1 Gout (non-billable); + G2 Goiter", Row(grid, 0)[10]);
                Assert.False(ICD10.Get("G1").Billable);

                Field<TextBox>(form, "txtErrors").Text = "x";
                // button42 is expected to empty the error text box.
                Field<Button>(form, "button42").PerformClick();
                Assert.Equal("", Field<TextBox>(form, "txtErrors").Text);

                // The checked rows' IDs are written into the filter in grid order, joined by
                // commas with no spaces.
                Field<Button>(form, "btnCopyMedicaids").PerformClick();
                Assert.Equal("GRD2,GRD3,GRD4", Field<TextBox>(form, "teMedicaidFilter").Text);
            }
        }

        [Fact]
        public void ResetMakesTheNextFillReadTheDatabaseAgain()
        {
            using (var form = Open())
            {
                var grid = Field<DataGridView>(form, "gvServices");
                // Changes the database behind the open form: GRD2 gets 2 units and GRD3's line
                // gets a payment of 53.88.
                Db.Run("update billing.service set units=2 where medicaid='GRD2'; update billing.raline set paid=53.88 where medicaid='GRD3'");
                Field<TextBox>(form, "teMedicaidFilter").Text = "GRD2,GRD3";
                // Refiltering alone still shows 1 unit and $0, so the grid reads from the caches
                // and not from the database.
                Assert.Equal(new[] { "1", "$0" }, new[] { Row(grid, 0)[5], Row(grid, 1)[7] });
                Field<ToolStripMenuItem>(form, "resetAllToolStripMenuItem").PerformClick();
                // The text differs from the current one by a space, so the filter changes again.
                // After Reset All the new values show.
                Field<TextBox>(form, "teMedicaidFilter").Text = "GRD2, GRD3";
                Assert.Equal(new[] { "2", "$53.88" }, new[] { Row(grid, 0)[5], Row(grid, 1)[7] });
            }
        }
    }
}
