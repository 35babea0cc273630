/*
 * Splits a date range into half-month periods and prints, for each one, visit and billing
 * statistics per service provider beside the claim amounts summed by radate. The constructor does
 * all the loading. It reads daily claim sums into daily_, rolls them up per period into byperiods_
 * and per radate into bydate_, then runs a ServiceSheet for each period to fill the statistic rows
 * kept in statlist_. Create only lays out what the constructor prepared: summary pages first, then
 * pages listing each radate with its per-period breakdown. An optional medicaid value narrows both
 * the claim query and the client list to one member.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Linq;
using CMN;
using static CMN.DB;
using Print;
using Print.Utils;
using DT = System.DateTime;

namespace Billing
{
    public class MonthlyBalanceReport: Print.Document
    {
        /// <summary>
        /// Cuts [from, to] into consecutive periods that end on the month's middle day or its last
        /// day, clipped to to. For Jan 1 to Feb 20 in a year whose February has 28 days, it yields
        /// Jan 1–15, Jan 16–31, Feb 1–15 and Feb 16–20. Returns an empty list when from is after
        /// to.
        /// </summary>
        public static List<DT[]> CreateBiMonth(DT from, DT to)
        {
            List<DT[]> list = new List<DT[]>();
            DT current = from;
            while (current <= to)
            {

                // The array is added to the list before its bounds are set. Both slots are
                // overwritten below, and the list holds this same array, so it sees those values.
                DT[] dts = new DT[] { from, to };
                list.Add(dts);
                dts[0] = current;
                int mid = MiddleDay(current);
                // A day on or before the middle day closes its period at the middle day; a later
                // day runs to the month's last day.
                if (mid >= current.Day)
                {
                    dts[1] = current.AddDays(mid - current.Day);
                    if (dts[1] > to) dts[1] = to;
                }
                else
                {
                    dts[1] = (current.AddDays(1 - current.Day).AddMonths(1)).AddDays(-1);
                    if(dts[1] > to) dts[1] = to;
                }
                // The next period starts the day after this one ends, so periods neither overlap
                // nor leave gaps.
                current = dts[1].AddDays(1);
            }
            return list;
        }
        /// <summary>
        /// The gap in days between the month's first and last day is one less than its length. A
        /// gap of 28 (a 29-day month) gives 14, and every other month gives 15.
        /// </summary>
        public static int MiddleDay(DT dt)
        {
            DT first = dt.AddDays(1 - dt.Day);
            DT last = first.AddMonths(1).AddDays(-1);
            int days = (last - first).Days;
            return days == 28 ? 14 : 15;
        }
        /// <summary>
        /// Fills result with claim sums keyed first by the start date's calendar day, then by
        /// radate as MM/dd/yyyy text, or "waiting..." when radate is null. The medicaid value has
        /// its single quotes doubled before it goes into the SQL text. Returns the LoadList
        /// outcome; when it fails, result is left untouched.
        /// </summary>
        public static bool LoadPaymentsByDay(DT from, DT to, IDbConnection conn, SortedList<DT, Dictionary<string,double>> result, string medicaid = null)
        {
            string query = "select sum(amount) as amount,radate,startdate as date from billing.all_claims where {2} startdate between {0} and {1}  group by radate, startdate order by startdate desc,radate desc";
            query = string.Format(query, Format.Value(from), Format.Value(to), medicaid == null ? "" : " member='" + medicaid.Replace("'", "''") + "' and ");
            var list = new DBItem<DBRecord.Item>.List_t();
            bool ok = DBItem<DBRecord.Item>.LoadList(DB.Select(query, conn), list);
            if (ok)
            {
                foreach (DBRecord.Item item in list)
                {
                    DT date = item.getDate("date").Date;
                    DTime radate = item.getDate("radate");
                    double amount = item.getDouble("amount");
                    // Each day's inner dictionary is created once and reused by later rows for the
                    // same day.
                    if (!result.ContainsKey(date)) result[date] = new Dictionary<string, double>();
                    string s = radate == null? "waiting..." : DTime.ToMMddyyyy(radate, "/");
                    result[date][s] = Math.Round(amount,2);

                }
            }
            return ok;

        }
        /// <summary>
        /// Works like LoadPaymentsByDay but groups by calendar month, keys each month by its first
        /// day, writes into payments_ and applies no member filter.
        /// </summary>
        private bool LoadPayments(DT from, DT to, IDbConnection conn)
        {
            string query = "select sum(amount) as amount,radate,month(startdate) as m ,year(startdate) as y from billing.all_claims where startdate between {0} and {1}  group by radate,month(startdate),year(startdate) order by year(startdate) desc, month(startdate) desc ,radate desc";
            query = string.Format(query, Format.Value(from), Format.Value(to));
            var list = new DBItem<DBRecord.Item>.List_t();
            bool ok = DBItem<DBRecord.Item>.LoadList(DB.Select(query, conn), list);
            if (ok)
            {
                foreach (DBRecord.Item item in list)
                {
                    DT date = new DT(item.getInt("y"), item.getInt("m"), 1);
                    DTime radate = item.getDate("radate");
                    double amount = item.getDouble("amount");
                    if (!payments_.ContainsKey(date)) payments_[date] = new Dictionary<string, double>();
                    string s = radate == null? "waiting..." : DTime.ToMMddyyyy(radate, "/");
                    payments_[date][s] = Math.Round(amount,2);

                }
            }
            return ok;

        }
        private Dictionary<DT, Dictionary<string, double>> payments_= new Dictionary<DT, Dictionary<string, double>>();
        List<ServiceSheet.Statistic> statlist_ = new List<ServiceSheet.Statistic>();
        /// <summary>
        /// Keyed by the period arrays from CreateBiMonth. Arrays compare by reference, so lookups
        /// only work with those same instances.
        /// </summary>
        Dictionary<DT[], Dictionary<string, double>> byperiods_ = new Dictionary<DT[], Dictionary<string, double>>();
        SortedList<DT, Dictionary<string, double>> daily_ = new SortedList<DT, Dictionary<string, double>>();
        /// <summary>
        /// Sorted by radate text compared as strings, so the order follows the MM/dd/yyyy
        /// characters rather than the calendar across years. Each inner map goes from period to
        /// summed amount.
        /// </summary>
        SortedList<string, Dictionary<DT[], double>> bydate_ = new SortedList<string, Dictionary<DT[], double>>();
        public MonthlyBalanceReport(DT from, DT to, IDbConnection conn, string medicaid = null)
        {
            List<DT[]> lst = CreateBiMonth(from, to);
            LoadPaymentsByDay(from, to, conn, daily_, medicaid);
            Client.MedDict_t medlist = new Client.MedDict_t();
            Client.Load(conn, medlist);
            List<string> al = medlist.Keys.ToList<string>();
            // The keys were copied into al first so entries can be removed without altering the
            // dictionary being enumerated. With no medicaid value, nothing is removed.
            foreach (string s in al) if (medicaid != null && s != medicaid) medlist.Remove(s);
            foreach (DT[] dts in lst)
            {
                byperiods_[dts] = new Dictionary<string, double>();
                // Walks each day of the period and adds that day's sums per radate both to the
                // period total and to that radate's entry for the period.
                for (DT day = dts[0]; day <= dts[1]; day = day.AddDays(1))
                {
                    if (daily_.ContainsKey(day))
                    {
                        foreach (string s in daily_[day].Keys)
                        {
                            if (!byperiods_[dts].ContainsKey(s)) byperiods_[dts][s] = 0;
                            byperiods_[dts][s] += daily_[day][s];
                            if (!bydate_.ContainsKey(s)) bydate_[s] = new Dictionary<DT[], double>();
                            if (!bydate_[s].ContainsKey(dts)) bydate_[s][dts] = 0;
                            bydate_[s][dts] += daily_[day][s];
                        }
                    }
                }

            }
            
            ServiceSheet.Statistic totstat = new ServiceSheet.Statistic(null, null);
            totstat.Title= "Total";
            foreach (DT[] period in byperiods_.Keys)
            {
                DT Mfrom = period[0];
                DT Mto = period[1];
                ServiceSheet shmonth = new ServiceSheet();
                // Cancelled, planned and billable visits are all switched on for this period's
                // sheet.
                shmonth.StatusFilter[ServiceInfoLine.Item.Statuses.Cancelled] = true;
                shmonth.StatusFilter[ServiceInfoLine.Item.Statuses.Planned] = true;
                shmonth.StatusFilter[ServiceInfoLine.Item.Statuses.Billable] = true;
                shmonth.Load(conn, medlist, Mfrom, Mto);
                shmonth.From = Mfrom;
                shmonth.To = Mto;
                ServiceSheet.Statistic stat = new ServiceSheet.Statistic(null,null);
                stat.Title  = DTime.IntervalText(period[0], period[1]);
                stat.Payments = byperiods_[period];
                ServiceSheet.Statistic monthstat = new ServiceSheet.Statistic(null,null);
                monthstat.Title = "Total on " + DTime.IntervalText(period[0], period[1]);
                // Sets the row order of the printed summary: the period header carrying Payments,
                // one row per provider code, then the period total. Create relies on this order
                // when it spans the payments cell.
                List<ServiceSheet.Statistic> lst1 = new List<ServiceSheet.Statistic>();
                lst1.Add(stat);
                foreach (string code in ServiceProvider.DBList.Keys)
                {
                    ServiceSheet.Statistic st = new ServiceSheet.Statistic(code, null);
                    st.Title = ServiceProvider.DBList[code][0].Name;
                    lst1.Add(st);
                }
                lst1.Add(monthstat);
                // Calculate fills every statistic in lst1 from the loaded sheet; the period total
                // is then added into the grand total.
                shmonth.Calculate(lst1);
                statlist_.AddRange(lst1);
                totstat.Add(monthstat);

            }
            statlist_.Add(totstat);
        }

        public override void Create()
        {
            Landscape = true;
            // After 30 statistic rows a new page starts, and the header row is repeated on it.
            int rowMax = 30;
            Style bold = new Style();
            Style boldsmall = bold.Resize(-3).Bold;
            Page page = null;
            int row = 0;
            List<Text> rowspanners = new List<Text>();
            foreach(ServiceSheet.Statistic stat in statlist_)
            {
                if (row == 0)
                {
                    page = AddPage();
                    page.Table.Append("", "Planned", boldsmall,
                        "Billable", boldsmall, "Paid", boldsmall, 
                        "Must Receive", boldsmall, "Must\nReturn", boldsmall, 
                        "Visits\nPer Day", boldsmall, 
                        "Payments", boldsmall);

                    page.Table.SetBorder(0, RectangleStyle.Border.Bottom, 0.01f);
                    page.Table.SetColumnWidth(Table.Column.SizePolicy.Multiple, new int[] { 0, 1, 2, 3, 4, 5, 6, 7 });
                }
                Style def = new Style().Resize(-1);
                // The title text picks the style: the grand total and the per-period totals are
                // bold at different sizes, and header rows that carry Payments are enlarged.
                if (stat.Title == "Total") def = def.Bold.Resize(-2) ;
                else if (stat.Title.StartsWith("Total on")) def = def.Bold.Resize(-1);
                if (stat.Payments != null) def = def.Bold.Resize(1);
                row++;
                
                // Rows without Payments show counts and dollar amounts. Header rows put only the
                // payment lines, in column 7.
                if (stat.Payments == null)
                {
                    page.Table.Append(stat.Title,
                        def, string.Format("{0} / ${1}", stat.ByStatusVisits[ServiceInfoLine.Item.Statuses.Planned],stat.PlannedToBill), 
                        def, string.Format("{0} / ${1}", stat.ByStatusVisits[ServiceInfoLine.Item.Statuses.Billable], stat.ToBill),
                        def, string.Format("${0}", stat.Paid),
                        def, string.Format("${0}", stat.PosOwn), 
                        def, "$" + Math.Abs(stat.NegOwn),
                        def,  stat.PerDayInfo, def
                        );
                }
                else
                {
                    List<string> items = new List<string>();
                    foreach(string key in stat.Payments.Keys)
                    {
                        // Each radate text is padded to 10 characters so the amounts line up under
                        // one another.
                        items.Add(CommonUtils.CharSpaceLeft(key, 10, ' ') + ": $" + stat.Payments[key]);
                    }
                    page.Table.Append(stat.Title,def,7, string.Join("\n", items.ToArray()));
                    // The payments cell is read back from the row just appended so its span can be
                    // set once all rows exist.
                    Text item = page.Table.GetItem(7, page.Table.Rows.Count - 1) as Text;
                    if (item != null)
                    {
                        rowspanners.Add(item);
                        page.Table.SetBorder(page.Table.Rows.Count-1, 7, RectangleStyle.Border.Bottom, 0.01f);
                    }

                }
                page.Table.SetBorder(page.Table.Rows.Count - 1, RectangleStyle.Border.Bottom, 0.01f);
                
                if (row >=rowMax) row = 0;
            }
            // Each payments cell spans its header row and one row per provider, so it runs down
            // beside the provider rows that follow its header.
            foreach (Text txt in rowspanners) txt.RowSpan = ServiceProvider.DBList.Count + 1;
            // Index of the last summary page, where the border loop below starts.
            int detialpagenum = Pages.Count - 1;
            page = AddPage();
            row = 0;
            // One row per radate: its sum over all periods, then each period's share on its own
            // line.
            foreach (string raDate in bydate_.Keys)
            {
                if (row >= rowMax)
                {
                    row = 0;
                    page = AddPage();
                }
                double total = 0;
                List<string> items = new List<string>();
                foreach (DT[] dts in bydate_[raDate].Keys)
                {
                    total += bydate_[raDate][dts];
                    items.Add(DTime.IntervalText(dts[0], dts[1]) + ":  $" + Math.Round(bydate_[raDate][dts],2));
                }
                page.Table.Append(raDate, "$" + Math.Round(total, 2),string.Join("\n",items.ToArray()));
                // A cell with n lines counts as n rows toward rowMax, so a radate paid in three
                // periods advances row by 3.
                if(items.Count > 1) row += items.Count-1;
                row ++;
            }
            // Draws all cell borders on every page from detialpagenum to the end.
            for (int i = detialpagenum; i < Pages.Count; i++)
            {
                Pages[i].Table.BorderAll(null, 0.01f);

            }
        }
    }
}
