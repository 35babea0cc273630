// TEMPORARY scaffolding for the reports issue: the helper of that issue replaces it with the real classes and deletes this file.
using System;
using System.Collections.Generic;
using System.Data;
namespace Billing
{
    public partial class ServiceSheet
    {
        public Dictionary<ServiceInfoLine.Item.Statuses, bool> StatusFilter = new Dictionary<ServiceInfoLine.Item.Statuses, bool>();
        public DateTime From, To;
        public void Load(IDbConnection conn, Client.MedDict_t clients, DateTime from, DateTime to) { throw new NotImplementedException(); }
        public List<ServiceInfoLine> Calculate(List<Statistic> stats) { throw new NotImplementedException(); }
        public class Statistic
        {
            public Statistic(string code, object x) { }
            public string Title;
            public Dictionary<string, double> Payments;
            public Dictionary<ServiceInfoLine.Item.Statuses, int> ByStatusVisits = new Dictionary<ServiceInfoLine.Item.Statuses, int>();
            public double PlannedToBill, ToBill, Paid, PosOwn, NegOwn;
            public string PerDayInfo;
            public void Add(Statistic s) { }
        }
    }
    public class ServiceInfoLine
    {
        public class Item { public enum Statuses { Cancelled, Planned, Billable } }
    }
    public class ServiceProvider
    {
        public string Name;
        public static Dictionary<string, List<ServiceProvider>> DBList { get { throw new NotImplementedException(); } }
    }
    public class BillingReport : MonthlyBalanceReport
    {
        public BillingReport(DateTime from, DateTime to, IDbConnection conn, string medicaid, bool billable, bool visits) : base(from, to, conn, medicaid) { }
    }
}
