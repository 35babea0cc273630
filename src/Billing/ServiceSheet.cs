using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace Billing
{
    /// <summary>
    /// The service lines of a set of clients in a period, with the statuses that StatusFilter lets
    /// through, and their sums as the monthly report shows them.
    /// </summary>
    public class ServiceSheet
    {
        public Dictionary<ServiceInfoLine.Item.Statuses, bool> StatusFilter = new Dictionary<ServiceInfoLine.Item.Statuses, bool>();
        public DateTime From, To;
        private List<ServiceInfoLine> lines_ = new List<ServiceInfoLine>();

        /// <summary>Reads the services of every service database in from..to for the clients given, and their remittance lines.</summary>
        public void Load(IDbConnection conn, Client.MedDict_t clients, DateTime from, DateTime to)
        {
            bool on;
            lines_ = Service.Loader.All.SelectMany(l => l.Func(l.DB, from, to, conn, null, null)).Select(s => new ServiceInfoLine(s))
                .Where(l => clients.ContainsKey(l.Service.Medicaid) && StatusFilter.TryGetValue(l.Status, out on) && on).ToList();
            RACache.Validate(conn, from, to);
        }

        /// <summary>Fills each statistic with the lines of its provider (all lines where it has none); returns the lines.</summary>
        public List<ServiceInfoLine> Calculate(List<Statistic> stats)
        {
            foreach (var stat in stats) stat.Fill(lines_.Where(l => (stat.Code == null || l.Service.TELBELIAProviderId == stat.Code) && (stat.Client == null || l.Service.Medicaid == stat.Client.Medicaid)).ToList());
            return lines_;
        }

        /// <summary>Empties the cache of rates, so the next lines are priced anew.</summary>
        public void ResetRates()
        {
            Rate.Reset();
        }

        /// <summary>The visits and money of one provider (or all, where Code is null) in a period.</summary>
        public class Statistic
        {
            /// <summary>The report's "Show Billable Visits" and "Show Visits Count" flags, set while it makes its pages.</summary>
            public static bool ShowBillableVisits, ShowVisitsCount;

            public Statistic(string code, Client client)
            {
                Code = code;
                Client = client;
                foreach (ServiceInfoLine.Item.Statuses s in Enum.GetValues(typeof(ServiceInfoLine.Item.Statuses))) ByStatusVisits[s] = 0;
            }
            public string Code { get; private set; }
            public Client Client { get; private set; }
            public string Title;
            /// <summary>Claim payments by remittance date; set on a period's header row only.</summary>
            public Dictionary<string, double> Payments;
            public Dictionary<ServiceInfoLine.Item.Statuses, int> ByStatusVisits = new Dictionary<ServiceInfoLine.Item.Statuses, int>();
            public double PlannedToBill, ToBill, Paid, PosOwn, NegOwn;
            /// <summary>The days with planned or billable visits.</summary>
            public int Days;

            /// <summary>Visits per day with visits (billable ones only with ShowBillableVisits), and their count with ShowVisitsCount.</summary>
            public string PerDayInfo
            {
                get
                {
                    int visits = ByStatusVisits[ServiceInfoLine.Item.Statuses.Billable] + (ShowBillableVisits ? 0 : ByStatusVisits[ServiceInfoLine.Item.Statuses.Planned]);
                    string perDay = Days == 0 ? "0" : Math.Round((double)visits / Days, 1).ToString();
                    return ShowVisitsCount ? string.Format("{0} ({1} in {2} days)", perDay, visits, Days) : perDay;
                }
            }

            internal void Fill(List<ServiceInfoLine> lines)
            {
                var s = new Statistic(Code, Client) { Days = lines.Where(l => l.Status != ServiceInfoLine.Item.Statuses.Cancelled).Select(l => l.Service.ServiceDate).Distinct().Count() };
                foreach (var l in lines)
                {
                    s.ByStatusVisits[l.Status]++;
                    double toBill = l.ToBill, paid = l.Paid, own = (l.Status == ServiceInfoLine.Item.Statuses.Billable ? toBill : 0) - paid;
                    if (l.Status == ServiceInfoLine.Item.Statuses.Planned) s.PlannedToBill += toBill;
                    if (l.Status == ServiceInfoLine.Item.Statuses.Billable) s.ToBill += toBill;
                    s.Paid += paid;
                    if (own > 0) s.PosOwn += own; else s.NegOwn += own;
                }
                Add(s);
            }

            /// <summary>Adds another statistic's visits, days and sums to this one.</summary>
            public void Add(Statistic s)
            {
                foreach (var k in s.ByStatusVisits.Keys) ByStatusVisits[k] += s.ByStatusVisits[k];
                Days += s.Days;
                PlannedToBill = Math.Round(PlannedToBill + s.PlannedToBill, 2);
                ToBill = Math.Round(ToBill + s.ToBill, 2);
                Paid = Math.Round(Paid + s.Paid, 2);
                PosOwn = Math.Round(PosOwn + s.PosOwn, 2);
                NegOwn = Math.Round(NegOwn + s.NegOwn, 2);
            }
        }
    }
}
