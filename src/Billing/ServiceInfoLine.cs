using System;
using System.Linq;

namespace Billing
{
    /// <summary>A client's service on one day as the monthly report counts it: its status, its price and what the remittances paid for it.</summary>
    public class ServiceInfoLine
    {
        public class Item
        {
            /// <summary>The same values as Service.Statuses.</summary>
            public enum Statuses { Planned = 1, Billable = 2, Cancelled = 3 }
        }

        public ServiceInfoLine(Service service) { Service = service; }
        public Service Service { get; private set; }
        public Item.Statuses Status { get { return (Item.Statuses)Service.Status; } }
        /// <summary>The units at the procedure's rate (Rate.Get); 0 where it has none.</summary>
        public double ToBill
        {
            get
            {
                var rate = Rate.Get(Service.Proc, Service.Units, Service.Level, Service.ServiceDate);
                return rate == null ? 0 : Math.Round(rate.RatePerUnit * Service.Units, 2);
            }
        }
        /// <summary>What the remittance lines of the day, provider, client and procedure (or of no procedure) paid; RACache.Validate first.</summary>
        public double Paid
        {
            get
            {
                var key = new EventKey { Date = Service.ServiceDate, Provider = Service.TELBELIAProviderId, Medicaid = Service.Medicaid };
                return Math.Round(RACache.Get(key).Where(l => l.Proc == "" || string.Equals(l.Proc, Service.Proc.ToString(), StringComparison.OrdinalIgnoreCase)).Sum(l => (double)l.Paid), 2);
            }
        }
    }
}
