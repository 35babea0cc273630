/*
 * Tests the billing manager form's Excel button and menu items, the monthly billing report and the
 * payments-by-day loader against a small fixed set of database rows. The constructor clears and
 * then inserts rows for clients RPT1 and RPT2, and resets the caches that would otherwise keep
 * data loaded by an earlier test. Dispose deletes every row whose key starts with RPT, so the
 * tests share the "db" collection and must not run in parallel with other users of those tables.
 * Each test then opens a form or builds a report and compares exact cell, CSV or message text with
 * values traced from the inserted rows.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CMN;
using Xunit;

namespace Billing.Tests
{
    /// <summary>The exports, the monthly statistics report and the task removal, on rows of clients RPT1 (with PA and a known lock-in provider) and RPT2 (neither).</summary>
    [Collection("db")]
    public class ReportTests : IDisposable
    {
        /// <summary>
        /// All inserted dates are offsets from this day: Day-6 is 03/01/2033 and Day+24 is
        /// 03/31/2033, so a report over that range covers exactly one month split at the 15th.
        /// </summary>
        static readonly DateTime Day = new DateTime(2033, 3, 7);

        public ReportTests()
        {
            // Runs the cleanup first so that rows left by an interrupted earlier run cannot
            // duplicate the keys inserted below.
            Dispose();
            Db.Run("insert into billing.client (medicaid, lastname, firstname, icd10) values ('RPT1','SMITH','ANNA',''), ('RPT2','BROWN','PAUL','')");
            // RPT1 at RPTA: billable on the 7th and 8th, planned on the 20th; RPT2 at RPTB: billable on the 9th, cancelled on the 10th.
            Db.Run("insert into billing.service (servicedate, provider, medicaid, proc, units, level, status) values (@p0,'RPTA','RPT1','s5102',1,1,2), (@p1,'RPTA','RPT1','s5102',1,1,2), (@p4,'RPTA','RPT1','s5102',1,1,1), (@p2,'RPTB','RPT2','t1019',8,0,2), (@p3,'RPTB','RPT2','t1019',8,0,3)",
                Day, Day.AddDays(1), Day.AddDays(2), Day.AddDays(3), Day.AddDays(13));
            // The parameters are, in order, Day, Day+5 and Day+2: claim 9901 is serviced on the
            // 7th and 9902 on the 9th, and both are remitted on the 12th.
            Db.Run("insert into billing.raline (icn, servicedate, provider, medicaid, proc, paid, radate) values (9901, @p0, 'RPTA', 'RPT1', 'S5102', 50.45, @p1), (9902, @p2, 'RPTB', 'RPT2', 'T1019', 50, @p1)", Day, Day.AddDays(5), Day.AddDays(2));
            // Claim 9903 for the 8th has a null radate, which LoadPaymentsByDay reports as
            // "waiting..." in ClaimsWithNoRemittanceDateAreWaiting.
            Db.Run("insert into billing.all_claims (provider, member, icn, startdate, amount, radate) values ('RPTA','RPT1',9901,@p0,50.45,@p2), ('RPTA','RPT1',9903,@p1,50.45,null), ('RPTB','RPT2',9902,@p3,50,@p2)", Day, Day.AddDays(1), Day.AddDays(5), Day.AddDays(2));
            // RPT1's PA runs from 03/01 to 03/31, which the CSV shows as "PA55
            // 03/01/2033-03/31/2033".
            Db.Run("insert into billing.paprovider (MemberId, PANumber, Codes, StartDate, EndDate) values ('RPT1', 'PA55', 'S5102', @p0, @p1)", Day.AddDays(-6), Day.AddDays(24));
            // Both clients get a lock-in reference, but only RPTLOCK has a remote_provider row, so
            // RPT1 shows "Lock-In Clinic" and RPT2 shows an empty cell.
            Db.Run("insert into billing.lockin (medicaid, type, reference, effectivedate) values ('RPT1', 'SOURC - SOURCE', 'RPTLOCK', '2015-01-01'), ('RPT2', 'SOURC - SOURCE', 'RPTNONE', '2015-01-01')");
            Db.Run("insert into billing.remote_provider (provider_id, national, name) values ('RPTLOCK', 'RPTLOCK', 'Lock-In Clinic')");
            Db.Run("insert into billing.serviceprovider (code, name) values ('RPTA', 'Sunrise Day'), ('RPTB', 'Helping Hands')");
            // The caches are reset after the inserts so the next lookup reads these rows rather
            // than data cached by another test.
            ServiceCache.Reset(); RACache.Reset(); RACache.ResetRecent(); Claiming.PAProvider.Reset(); MedicaidEligibility.LockIn.Reset();
            // The non-public static field all_ is set to null by reflection, alongside the Reset
            // calls above.
            typeof(KDC.RemoteServer.Provider).GetField("all_", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
        }

        public void Dispose()
        {
            // Every delete is limited to keys starting with RPT, so only rows these tests insert
            // are removed; mmis_security is cleared here because
            // ShowPasswordsListsEachProvidersUserAndPassword adds to it.
            Db.Run("delete from billing.client where medicaid like 'RPT%'; delete from billing.service where medicaid like 'RPT%'; delete from billing.raline where medicaid like 'RPT%'");
            Db.Run("delete from billing.all_claims where member like 'RPT%'; delete from billing.paprovider where MemberId like 'RPT%'; delete from billing.lockin where medicaid like 'RPT%'");
            Db.Run("delete from billing.remote_provider where provider_id like 'RPT%'; delete from billing.serviceprovider where code like 'RPT%'; delete from billing.mmis_security where provider like 'RPT%'");
        }

        /// <summary>The form for Day..Day+3, shown, so its grid is filled and its buttons can be clicked.</summary>
        static BillingManagerForm Open()
        {
            var form = new BillingManagerForm();
            ((DateTimePicker)form.Controls.Find("dtpFrom", true)[0]).Value = Day;
            ((DateTimePicker)form.Controls.Find("dtpTo", true)[0]).Value = Day.AddDays(3);
            form.Show();
            return form;
        }

        /// <summary>
        /// Searches depth-first through nested drop-down menus and returns the first item with that
        /// name, or null when none matches.
        /// </summary>
        static ToolStripItem Find(ToolStripItemCollection items, string name)
        {
            return items.Cast<ToolStripItem>().Select(i => i.Name == name ? i : i is ToolStripMenuItem m ? Find(m.DropDownItems, name) : null).FirstOrDefault(i => i != null);
        }

        static void Click(Form form, string menuItem)
        {
            // If no item has the given name, Find returns null and PerformClick throws, failing
            // the test.
            Find(((MenuStrip)form.Controls.Find("menuStrip1", true)[0]).Items, menuItem).PerformClick();
        }

        [Fact]
        public void ExcelButtonShowsOneRowPerGroupWithSeventeenColumns()
        {
            // RPT2's two lines are covered by two PAs; its PA range runs from the first start to the last end.
            Db.Run("insert into billing.paprovider (MemberId, PANumber, Codes, StartDate, EndDate) values ('RPT2', 'PA61', 'T1019', @p0, @p0), ('RPT2', 'PA62', 'T1019', @p1, @p2)", Day.AddDays(2), Day.AddDays(3), Day.AddDays(23));
            // The PA cache is reset again because this test adds RPT2's PAs after the
            // constructor's reset.
            Claiming.PAProvider.Reset();
            using (var form = Open())
            {
                ((Button)form.Controls.Find("button40", true)[0]).PerformClick();
                // Last picks the most recently opened window whose title ends with " - Excel", the
                // one the button just opened.
                var window = Application.OpenForms.Cast<Form>().Last(f => f.Text.EndsWith(" - Excel"));
                var grid = (DataGridView)window.Controls[0];
                Assert.Equal(17, grid.ColumnCount);
                // Three rows are the header row plus one row for each client group.
                Assert.Equal(3, grid.RowCount);
                // Each header names its column's values: the ICD10 codes in F, the PA's reference, member, phone and dates in M to P.
                Assert.Equal(new[] { "ICD10", "PA Reference", "PA Member Name", "PA Phone", "PA Dates", "ICD10 Text" }, new[] { 5, 12, 13, 14, 15, 16 }.Select(c => grid.Rows[0].Cells[c].Value));
                // Values are padded with a space on each side; RPT1's two billable visits at
                // $50.45 each give $100.9, and 9901 remits $50.45.
                Assert.Equal(new[] { " 1 ", " SMITH, ANNA ", " RPT1 ", " RPTA ", " S5102 ", "  ", " 2 ", " 2 ", " $100.9 ", " $50.45 " }, grid.Rows[1].Cells.Cast<DataGridViewCell>().Take(10).Select(c => c.Value));
                Assert.Equal(" Lock-In Clinic ", grid.Rows[1].Cells[11].Value);
                Assert.Equal("  ", grid.Rows[2].Cells[11].Value);
                // The range runs from PA61's start on the 9th to PA62's end on the 30th.
                Assert.Equal(" 03/09/2033-03/30/2033 ", grid.Rows[2].Cells[15].Value);
                window.Close();
            }
        }

        [Fact]
        public void ServicesSummaryWritesOneCsvRowPerGroup()
        {
            string folder = ConfigurationManager.AppSettings["CsvFolder"];
            // The folder's files are listed beforehand so the new summary can be found with
            // Except, and Single fails if the click wrote none or several.
            var before = Directory.Exists(folder) ? Directory.GetFiles(folder) : new string[0];
            using (var form = Open()) Click(form, "servicesSummaryToolStripMenuItem");
            string path = Directory.GetFiles(folder, "Summary *.csv").Except(before).Single();
            var lines = File.ReadAllLines(path);
            File.Delete(path);
            // Columns are counted on the header only, because data rows contain a quoted "SMITH,
            // ANNA" whose comma Split would also cut.
            Assert.Equal(19, lines[0].Split(',').Length);
            Assert.Equal(3, lines.Length);
            // RPT1 has a PA and a lock-in provider that the directory knows; RPT2 has no PA and its lock-in provider is not found.
            Assert.Equal("1,\"SMITH, ANNA\",RPT1,RPTA,S5102,RPT1,2,2,$100.9,$50.45,Adult Day Health,Lock-In Clinic,PA55 03/01/2033-03/31/2033,S5102,,03/07/2033-03/08/2033,,,", lines[1]);
            // Only 03/09 is listed as RPT2's date, although its cancelled row on 03/10 also falls
            // in Day..Day+3.
            Assert.Equal("2,\"BROWN, PAUL\",RPT2,RPTB,T1019,RPT2,2,8,$40.4,$50,Personal Support,,,,,03/09/2033,,,", lines[2]);
        }

        static List<string[]> Rows(Print.Document report)
        {
            // Flattens the rows of every page into one list; a cell that is not Print.Text becomes
            // null.
            return report.Pages.SelectMany(p => p.Table.Rows).Select(r => r.Select(i => (i as Print.Text)?.Value).ToArray()).ToList();
        }

        [Fact]
        public void ReportTotalsEachHalfMonthAndTheFlagsChooseTheVisitsCell()
        {
            var report = new BillingReport(Day.AddDays(-6), Day.AddDays(24), Adapt.Open, null, false, false);
            report.Create();
            var rows = Rows(report);
            // Sunrise Day appears once for each half month, so the first match is 03/01-03/15 and
            // the last is 03/16-03/31.
            string[] first = rows.First(r => r[0] == "Sunrise Day"), second = rows.Last(r => r[0] == "Sunrise Day");
            Assert.Equal(new[] { "Sunrise Day", "0 / $0", "2 / $100.9", "$50.45", "$50.45", "$0", "1" }, first.Take(7));
            // The "1 / $50.45" in the second half comes from RPT1's planned service on the 20th.
            Assert.Equal(new[] { "Sunrise Day", "1 / $50.45", "0 / $0", "$0", "$0", "$0", "1" }, second.Take(7));
            // The $9.6 equals the $50 remitted for 9902 less the $40.4 shown for RPT2's services.
            Assert.Equal(new[] { "Helping Hands", "0 / $0", "1 / $40.4", "$50", "$0", "$9.6", "1" }, rows.First(r => r[0] == "Helping Hands").Take(7));
            // The half-month total sums the groups: 2 / $100.9 plus 1 / $40.4 gives 3 / $141.3,
            // and $50.45 plus $50 gives $100.45.
            Assert.Equal(new[] { "Total on 03/01/2033-03/15/2033", "0 / $0", "3 / $141.3", "$100.45", "$50.45", "$9.6", "1" }, rows.Single(r => r[0].StartsWith("Total on 03/01")).Take(7));
            Assert.Equal(new[] { "Total", "1 / $50.45", "3 / $141.3", "$100.45", "$50.45", "$9.6", "1" }, rows.Single(r => r[0] == "Total").Take(7));
            Assert.Contains(rows, r => r[0] == "03/16/2033-03/31/2033");

            // With "RPT1" and both flags set, the last column shows the visits text instead of a
            // count.
            report = new BillingReport(Day.AddDays(-6), Day.AddDays(24), Adapt.Open, "RPT1", true, true);
            report.Create();
            rows = Rows(report);
            // 2 visits over 3 days is 0.67, shown rounded to one decimal as 0.7.
            Assert.Equal("0.7 (2 in 3 days)", rows.Single(r => r[0] == "Total")[6]);
            // Helping Hands serves only RPT2, so with RPT1 passed its visits cell counts nothing.
            Assert.Equal("0 (0 in 0 days)", rows.First(r => r[0] == "Helping Hands")[6]);
        }

        [Fact]
        public void ClaimsWithNoRemittanceDateAreWaiting()
        {
            // Keyed by service day; each inner dictionary maps a remittance date, or "waiting..."
            // when none is set, to the amount.
            var payments = new SortedList<DateTime, Dictionary<string, double>>();
            Assert.True(MonthlyBalanceReport.LoadPaymentsByDay(Day, Day.AddDays(1), Adapt.Open, payments, "RPT1"));
            Assert.Equal(50.45, payments[Day]["03/12/2033"]);
            Assert.Equal(50.45, payments[Day.AddDays(1)]["waiting..."]);
        }

        [Fact]
        public void RemoveAllTasksEmptiesTheTasksTable()
        {
            Db.Run("insert into billing.tasks (task, provider) values ('check', 'RPTA'), ('claim status', 'RPTB')");
            // The form is not shown here; clicking the menu item works without it.
            using (var form = new BillingManagerForm()) Click(form, "removeAllTasksToolStripMenuItem");
            Assert.Equal(0L, Convert.ToInt64(DB.Select("select count(*) from billing.tasks", Adapt.Open).Rows[0][0]));
        }

        [Fact]
        public void ShowPasswordsListsEachProvidersUserAndPassword()
        {
            Db.Run("insert into billing.mmis_security (provider, username, password) values ('RPTA', 'ann', 'pw1'), ('RPTB', 'ben', 'pw2')");
            string text = null;
            // The message box is modal; a timer reads its text and closes it.
            using (var timer = new Timer { Interval = 300 })
            {
                // A WinForms timer ticks on the UI thread, which keeps pumping messages while the
                // modal box is open, so this handler runs during the Click call and checks every
                // 300 ms until the box appears.
                timer.Tick += (s, e) =>
                {
                    var box = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Text == "MMIS Passwords");
                    if (box == null) return;
                    // The box's text is read from its non-public instance field msgbox_text by
                    // reflection.
                    text = (string)box.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(box);
                    box.Close();
                };
                timer.Start();
                using (var form = new BillingManagerForm()) Click(form, "showPasswordsToolStripMenuItem");
            }
            Assert.Contains("RPTA: ann / pw1\nRPTB: ben / pw2", text);
        }
    }
}
