/*
 * Checks task messages, rates, status filters, client ICD-10 lists, the WR.Search filter syntax,
 * half-month periods and the robot window's log. Messages built with CreateClaim, VoidClaim,
 * ViewEligibility and ViewClaims are turned into XML. They are read back through
 * NewRobot.Task.Parse, whose rec returns each field as a string, so each test checks the round
 * trip. TaskAndPATests write to the database and share the "db" collection with the other database
 * tests. The remaining classes need no database.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Billing;
using MMIS;
using Xunit;

namespace Billing.Tests
{
    public class TaskMessageTests
    {
        static NewRobot.Task Parsed(string xml)
        {
            // Every task here is built for provider P1. A message that fails to parse fails the
            // test at once.
            var task = new NewRobot.Task(xml, "P1", 1);
            Assert.True(task.Parse());
            return task;
        }

        [Fact]
        public void CreateClaimIsParsedWithItsAttributes()
        {
            // The diagnoses include padding and an invalid entry. The record is expected to hold
            // the trimmed "F03" and "I10" as diagnosis1 and diagnosis2, with "BAD CODE" left out.
            var diag = new[] { " F03 ", "BAD CODE", "I10" };
            var task = Parsed(new CreateClaim("PA1", "M<1", "DOE", "JOHN", 5, "R1", "P1", "P2", "P3", new DTime(new DateTime(1950, 2, 3)),
                new DTime(new DateTime(2015, 9, 1)), new DTime(new DateTime(2015, 9, 2)), "TF", "S5102", 2, diag, "L", 3).XML);
            Assert.True(task.IsCreate);
            Assert.False(task.IsVoid || task.IsView || task.IsEligibility);
            // "M<1" checks that a "<" in the member ID survives the XML round trip. The account is
            // P1 followed by the birth date as MMddyyyy, and the amount 5 is written as "05.00".
            Assert.Equal(new[] { "M<1", "P1-02031950", "09/01/2015", "05.00", "F", "F03", "I10", "PA1" },
                new[] { "memberID", "account", "fromDate", "amount", "sex", "diagnosis1", "diagnosis2", "pa" }.Select(k => task.rec.getString(k)));
            Assert.Equal("F03", diag[0]);
        }

        [Fact]
        public void VoidViewAndEligibilityAreParsedAsTheirKinds()
        {
            Assert.True(Parsed(new VoidClaim(123, "P1").XML).IsVoid);
            Assert.True(Parsed(new ViewEligibility("M1", "P1", new DTime(new DateTime(2015, 9, 1))).XML).IsEligibility);

            // A range query carries both dates and leaves memberID and radate empty.
            var range = Parsed(new ViewClaims(new DTime(new DateTime(2015, 9, 1)), new DTime(new DateTime(2015, 9, 30)), "P1").XML);
            Assert.True(range.IsView);
            Assert.Equal(new[] { "", "09/01/2015", "09/30/2015", "" }, new[] { "memberID", "fromDate", "throughDate", "radate" }.Select(k => range.rec.getString(k)));

            // Setting RADATE makes the request ask by remittance date. The parsed record is
            // expected to drop the from and through dates the constructor was given, and to keep
            // the member.
            var byDate = new ViewClaims("M1", "9", new DTime(new DateTime(2015, 9, 1)), new DTime(new DateTime(2015, 9, 30)), "P1") { RADATE = new DTime(new DateTime(2015, 10, 7)) };
            var ra = Parsed(byDate.XML);
            Assert.Equal(new[] { "M1", "", "", "10/07/2015" }, new[] { "memberID", "fromDate", "throughDate", "radate" }.Select(k => ra.rec.getString(k)));
        }

        [Fact]
        public void TextWithoutTodoIsNotATask()
        {
            var task = new NewRobot.Task("<other type='void_claim'/>", "P1", 1);
            Assert.False(task.Parse());
            Assert.False(task.IsVoid);
        }
    }

    [Collection("db")]
    public class TaskAndPATests
    {
        [Fact]
        public void TaskIsLoadedByIdAndUid()
        {
            string error = "";
            var task = new NewRobot.Task(new VoidClaim(5, "P1").XML, "P1", 2);
            // No transaction is passed. Saving gives the task the Id that Load looks it up by.
            Assert.True(task.DBSave(CMN.Adapt.Open, null, ref error), error);
            var loaded = NewRobot.Task.Load((uint)task.Id, null, CMN.Adapt.Open);
            Assert.True(loaded.Parse());
            Assert.True(loaded.IsVoid);
            // With the uid "other" the same id returns null, so the uid has to match as well.
            Assert.Null(NewRobot.Task.Load((uint)task.Id, "other", CMN.Adapt.Open));
            // Deleting the task keeps repeated runs from piling up rows.
            Assert.True(task.DBDelete(CMN.Adapt.Open, null, ref error), error);
        }

        [Fact]
        public void PAIsFoundByMemberDateAndProcedure()
        {
            Db.Run("delete from billing.paprovider where MemberId='LIB1'");
            // The two LIB1 PAs overlap from January 5 to 10. "early" runs January 1–10 and covers
            // T1019. "late" runs January 5 to February 1 and covers T1019-U1 and S5102.
            Db.Run("insert into billing.paprovider (MemberId, PANumber, Codes, StartDate, EndDate) values ('LIB1','late','T1019-U1,S5102','2030-01-05','2030-02-01'), ('LIB1','early','T1019','2030-01-01','2030-01-10')");
            Claiming.PAProvider.Reset();
            Assert.True(Claiming.PAProvider.Load(CMN.Adapt.Open));
            Assert.True(Claiming.PAProvider.HasAny("LIB1"));
            Assert.False(Claiming.PAProvider.HasAny("LIB2"));
            // On January 10 both cover the date, and "early" is the one expected.
            Assert.Equal("early", Claiming.PAProvider.Find(new DateTime(2030, 1, 10), "LIB1", "T1019").PANumber);
            var late = Claiming.PAProvider.Find(new DateTime(2030, 1, 11), "LIB1", "T1019");
            // On January 11 only "late" is left. CodesText returns its entry for the procedure,
            // with the modifier kept.
            Assert.Equal("T1019-U1", late.CodesText("T1019"));
            Assert.Equal("S5102", late.CodesText("S5102"));
            // February 2 is after both end dates, so no PA is found.
            Assert.Null(Claiming.PAProvider.Find(new DateTime(2030, 2, 2), "LIB1", "T1019"));
        }
    }

    public class RateTests
    {
        /// <summary>
        /// Lookups default to January 1 of the given year, 2015 unless one is passed, which is
        /// after the October 2014 rate change.
        /// </summary>
        static Rate Get(Procedure.Codes proc, uint units, uint level, int year = 2015) { return Rate.Get(proc, units, level, new DateTime(year, 1, 1)); }

        [Fact]
        public void EachProcedurePricesItsBranches()
        {
            Assert.Equal("TF", Get(Procedure.Codes.S5101, 1, 2).Modifier);
            Assert.Equal(50.45f, Get(Procedure.Codes.S5102, 1, 1).RatePerUnit);
            // S5102 has no rate at level 3, and S5170 has none for zero units.
            Assert.Null(Get(Procedure.Codes.S5102, 1, 3));
            // T1019 changes between 10 and 11 units, and T1021 between 5 and 6. The expected rates
            // and modifiers at each side are shown.
            Assert.Equal(5.05f, Get(Procedure.Codes.T1019, 10, 0).RatePerUnit);
            Assert.Equal("TF", Get(Procedure.Codes.T1019, 11, 0).Modifier);
            Assert.Equal("U1", Get(Procedure.Codes.T1021, 5, 0).Modifier);
            Assert.Equal(8.98f, Get(Procedure.Codes.T1021, 6, 0).RatePerUnit);
            Assert.Equal(6.58f, Get(Procedure.Codes.S5170, 1, 0).RatePerUnit);
            Assert.Null(Get(Procedure.Codes.S5170, 0, 0));
        }

        [Fact]
        public void PayPeriodChangesOnFirstOctober2014()
        {
            Assert.Equal(4.74f, Rate.Get(Procedure.Codes.T1019, 4, 0, new DateTime(2014, 9, 30)).RatePerUnit);
            Assert.Equal(5.05f, Rate.Get(Procedure.Codes.T1019, 4, 0, new DateTime(2014, 10, 1)).RatePerUnit);
        }

        [Fact]
        public void ProceduresListEveryCodeButNone()
        {
            // Five procedures are listed, and the None code has no entry.
            Assert.Equal(5, Procedure.All.Count);
            Assert.Equal(Service.Types.HDM, Procedure.All[Procedure.Codes.S5170].Type);
            Assert.False(Procedure.All.ContainsKey(Procedure.Codes.None));
        }
    }

    public class StatusAndCodeTests
    {
        [Fact]
        public void StatusGroupFilterMatchesItsMembersAndExactFilterOnlyItself()
        {
            var rebill = new ServiceLineStatus(ServiceLineStatus.Types.Rebill);
            // A Rebill filter also matches ToBilling and All, but a ToBilling filter does not
            // match Rebill, so the relation runs one way only.
            Assert.True(rebill.Contains(ServiceLineStatus.Types.ToBilling));
            Assert.True(rebill.Contains(ServiceLineStatus.Types.Rebill));
            Assert.False(rebill.Contains(ServiceLineStatus.Types.NeverBilled));
            Assert.False(new ServiceLineStatus(ServiceLineStatus.Types.ToBilling).Contains(ServiceLineStatus.Types.Rebill));
            Assert.True(rebill.Contains(ServiceLineStatus.Types.All));
            Assert.Equal("Available for Billing - Rebill", ServiceLineStatus.GetTitle(ServiceLineStatus.Types.Rebill));
            Assert.Equal("Denied", ServiceLineStatus.GetTitle(ServiceLineStatus.Types.Denied));
        }

        [Fact]
        public void ClientCodesRoundTripWithNonBillableMarks()
        {
            // Codes may be separated by commas or semicolons with any spacing. A leading "-" marks
            // a code as not billing. The output writes that mark back and uses ", " between all
            // codes.
            var codes = ClientICD10.FromString("A1, -B2;C3  ");
            Assert.Equal(new[] { true, false, true }, codes.Select(c => c.Billing));
            Assert.Equal("A1, -B2, C3", ClientICD10.ToString(codes));
            // IndexOf ignores the "-" mark but matches case exactly, so "b2" is not found.
            Assert.Equal(1, ClientICD10.IndexOf(codes, "B2"));
            Assert.Equal(-1, ClientICD10.IndexOf(codes, "b2"));
        }

        [Fact]
        public void SearchReadsQuotedAndUnquotedValuesAndOperators()
        {
            // Items are split at ";". In the first, the name before "<" is GetAs, the tag follows,
            // and the name after ">" is SetAs. A quoted value keeps its comma and space, and "!="
            // and "*=" are read as operators.
            var list = WR.Search.FromString("a<input name='u, v', type != text> b; <div id*=x>");
            Assert.Equal(2, list.Count);
            Assert.Equal(new[] { "a", "input", "b" }, new[] { list[0].GetAs, list[0].Tag, list[0].SetAs });
            Assert.Equal(new[] { "name=u, v", "type!=text" }, list[0].Attributes.Select(a => a.Type + a.Oper + a.Value));
            Assert.Equal("id*=x", list[1].Attributes.Select(a => a.Type + a.Oper + a.Value).Single());
            // A list made of these two items is expected to give no items at all.
            Assert.Empty(WR.Search.FromString("<a>; input b"));
            // A last filter with an operator and no value searches for an empty value.
            Assert.Equal("name=", WR.Search.FromString("<input name=>").Single().Attributes.Select(a => a.Type + a.Oper + a.Value).Single());
        }

        [Fact]
        public void HalfMonthPeriodsSplitAtTheMiddleDay()
        {
            // February splits after day 14 in leap year 2024 and after day 15 in 2023. January
            // splits after day 15, as the periods below show.
            Assert.Equal(14, MonthlyBalanceReport.MiddleDay(new DateTime(2024, 2, 10)));
            Assert.Equal(15, MonthlyBalanceReport.MiddleDay(new DateTime(2023, 2, 10)));
            // Periods are clipped to the range at both ends, so January 10 to February 20 gives
            // four half-month pieces.
            var periods = MonthlyBalanceReport.CreateBiMonth(new DateTime(2024, 1, 10), new DateTime(2024, 2, 20));
            Assert.Equal(new[] { "1/10-1/15", "1/16-1/31", "2/1-2/14", "2/15-2/20" }, periods.Select(p => p[0].ToString("M/d") + "-" + p[1].ToString("M/d")));
            // An end before the start gives no periods.
            Assert.Empty(MonthlyBalanceReport.CreateBiMonth(new DateTime(2024, 2, 1), new DateTime(2024, 1, 1)));
        }
    }

    public class RobotWindowTests
    {
        [Fact]
        public void RunLogsEachCommandLineAndClearEmptiesTheLog()
        {
            using (var window = new RobotWindow("P100"))
            {
                window.Show();
                var log = (System.Windows.Forms.TextBox)window.Controls.Find("teLog", true)[0];
                // Four command lines are given, one of them without a colon. The expected log
                // lists the two checks and the do command, each followed by its result, and leaves
                // the colon-less line out.
                window.Controls.Find("teCmd", true)[0].Text = "check: <input name=USERNAME> U\r\nno colon here\r\ncheck: X<input> Y\r\ndo: value: U demo";
                ((System.Windows.Forms.Button)window.Controls.Find("button3", true)[0]).PerformClick();
                // The window's timer hands the robot's log to the text box once a second.
                for (var until = DateTime.Now.AddSeconds(5); log.Text == "" && DateTime.Now < until; System.Threading.Thread.Sleep(50))
                    System.Windows.Forms.Application.DoEvents();
                // Under Mono the browser holds no page, so the check finds nothing; nor does one that starts from an item never stored.
                Assert.Equal("\r\ncheck <input name=USERNAME> U\r\nnone\r\ncheck X<input> Y\r\nnone\r\ndo: value: U demo\r\ndone", log.Text);
                ((System.Windows.Forms.Button)window.Controls.Find("button2", true)[0]).PerformClick();
                // button2 is expected to empty the log.
                Assert.Equal("", log.Text);
            }
        }
    }
}
