using System;
using System.Collections.Generic;
using System.Linq;

namespace Billing
{
    /// <summary>
    /// A line of the services grid: the services of one day, provider and Medicaid ID, with what
    /// the remittances paid for them, their PA and the client's ICD10 codes.
    /// </summary>
    public class ServiceEvent
    {
        public ServiceEvent(DateTime date, string db, string provider, string medicaid, List<Service> services)
        {
            Date = date;
            DB = db;
            ProviderId = provider;
            Medicaid = medicaid;
            Services = services;
        }

        public DateTime Date { get; private set; }
        public string DB { get; private set; }
        public string ProviderId { get; private set; }
        public string Medicaid { get; private set; }
        public List<Service> Services { get; private set; }
        public EventKey Key { get { return new EventKey { Date = Date, Provider = ProviderId, Medicaid = Medicaid }; } }
        /// <summary>Set by the form from the client list; null for an unknown client.</summary>
        public Client Client { get; set; }

        public Procedure.Codes Proc { get { return Services.First().Proc; } }
        public Procedure Program { get { return Procedure.All[Proc]; } }
        public Service.Types MedicaidType { get { return Program.Type; } }
        /// <summary>True where a service of the day is billable.</summary>
        public bool Bill { get { return Services.Any(s => s.Status == Service.Statuses.Billable); } }
        public int Units { get { return Services.Where(s => s.Status == Service.Statuses.Billable).Sum(s => (int)s.Units); } }
        /// <summary>The day's billable units at the procedure's rate; 0 where Rate.Get has none.</summary>
        public float ToBill
        {
            get
            {
                var rate = Rate.Get(Proc, (uint)Units, Services.First().Level, Date);
                return rate == null ? 0 : rate.RatePerUnit * Units;
            }
        }
        public List<Claiming.RALine> RALines { get { return RACache.Get(Key); } }
        public float Paid { get { return RALines.Sum(l => l.Paid); } }
        /// <summary>The error codes of the latest remittance line.</summary>
        public List<string> LastError
        {
            get
            {
                var last = RALines.OrderBy(l => l.RaDate == null ? DateTime.MaxValue : l.RaDate.Value).LastOrDefault();
                return last == null ? new List<string>() : last.EOB.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(c => c.Trim()).ToList();
            }
        }

        private Claiming.PAPA pa_;
        /// <summary>The PA that covers the day, found on first use.</summary>
        public Claiming.PAPA Pa { get { return pa_ ?? (pa_ = Claiming.PAPA.Find(Date, Medicaid, Proc.ToString())); } }

        public string FullName { get { return Client == null ? "" : Client.FullName; } }
        private ClientICD10[] Codes { get { return Client == null ? null : ClientICD10.FromString(Client.ICD10); } }
        /// <summary>The client's ICD10 codes, null for an unknown client.</summary>
        public List<string> ICD10 { get { return Codes == null ? null : Codes.Select(c => c.Code).ToList(); } }
        public bool IsICD10 { get { return ICD10 != null && ICD10.Any(); } }
        public string ICDText { get { return Codes == null ? "" : string.Join("\n", Codes.Select(c => c.FullName)); } }

        public ServiceLineStatus Status
        {
            get
            {
                float toBill = ToBill, paid = Paid;
                if (!Bill) return new ServiceLineStatus(ServiceLineStatus.Types.NoServices);
                if (!RALines.Any()) return new ServiceLineStatus(ServiceLineStatus.Types.NeverBilled);
                if (paid <= 0) return new ServiceLineStatus(LastError.Any() ? ServiceLineStatus.Types.Rebill : ServiceLineStatus.Types.Denied);
                if (Math.Abs(paid - toBill) < 0.005) return new ServiceLineStatus(ServiceLineStatus.Types.PaidFully);
                return new ServiceLineStatus(paid < toBill ? ServiceLineStatus.Types.PaidParticulary : ServiceLineStatus.Types.MustReturnMoney);
            }
        }
    }
}
