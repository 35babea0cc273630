using System;
using System.Data;

namespace Billing
{
    /// <summary>
    /// The monthly statistics report of the report menu: MonthlyBalanceReport, with the menu's two
    /// flags choosing what its "Visits Per Day" cells say.
    /// </summary>
    public class BillingReport : MonthlyBalanceReport
    {
        private readonly bool billable_, visits_;
        public BillingReport(DateTime from, DateTime to, IDbConnection conn, string medicaid, bool billable, bool visits) : base(from, to, conn, medicaid)
        {
            billable_ = billable;
            visits_ = visits;
        }

        public override void Create()
        {
            ServiceSheet.Statistic.ShowBillableVisits = billable_;
            ServiceSheet.Statistic.ShowVisitsCount = visits_;
            try { base.Create(); }
            finally { ServiceSheet.Statistic.ShowBillableVisits = ServiceSheet.Statistic.ShowVisitsCount = false; }
        }
    }
}
