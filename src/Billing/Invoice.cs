/*
 * Builds billing invoices from two sources and matches stored side payments against them. Load
 * first sums claim amounts per remittance date into invoices under one code. Only if that succeeds
 * does it group billable services per client, service type and calendar month into capped
 * invoices, appending both kinds to the caller's list. The static Assign groups payments by code
 * and start date and gives each invoice the list for its code, and the instance Assign draws from
 * those payments oldest first. Because UsedAmount lives on the shared payment objects, earlier
 * invoices in the list are paid before later ones.
 */
using System.Collections.Generic;
using System.Linq;
using System.Data;
using CMN;

namespace Billing
{
    public class Invoice
    {
        public string Code;
        public string Title;
        public double Amount;
        public DTime DueDate;
        public System.DateTime From, To;

        /// <summary>
        /// Maps each payment drawn on to the part of it credited to this invoice; PaidAmount is the
        /// sum of these values.
        /// </summary>
        public Dictionary<SidePayment, double> Payments = new Dictionary<SidePayment, double>();

        /// <summary>
        /// The three status flags compare paid against billed rounded to cents, so tiny floating
        /// remainders count as settled; an invoice with a positive amount and no payments is none
        /// of the three.
        /// </summary>
        public bool IsOverpaid { get { return System.Math.Round(PaidAmount - Amount, 2) > 0; } }
        public bool IsPart { get { return PaidAmount > 0 && System.Math.Round(PaidAmount - Amount, 2) < 0; } }
        public bool IsClosed { get { return System.Math.Round(PaidAmount - Amount, 2) == 0; } }

        public static void Assign(SidePayment.List_t pays, List<Invoice> invoices)
        {
            // Groups payments by Code, then by ascending start date, so each invoice only sees
            // payments carrying its own code.
            SidePayment.CodeDict_t existing_pays = new SidePayment.CodeDict_t(pays);

            // Invoices are handled in list order and share payment objects, so a payment used up
            // by one invoice has nothing left for the next with the same code.
            foreach (Invoice inv in invoices)
            {
                if (!existing_pays.ContainsKey(inv.Code)) continue;

                inv.Assign(existing_pays[inv.Code]);
            }
        }


        public double PaidAmount
        {
            get
            {
                double paid = 0;
                foreach (SidePayment pay in Payments.Keys)
                {
                    paid += Payments[pay];
                }
                return paid;
            }
        }

        /// <summary>
        /// Walks payments by ascending start date and takes from each what it can until the invoice
        /// is covered. Example: with Amount 100, nothing paid and a first payment with 60 free,
        /// Payments records 60 and that payment is used up; a second payment with 70 free gets
        /// toPay 40, records 40 and keeps 30 for other invoices.
        /// </summary>
        public void Assign(System.Collections.Generic.SortedList<System.DateTime, SidePayment.List_t> pays)
        {
            foreach (System.DateTime dt in pays.Keys)
            {
                foreach (SidePayment sp in (System.Collections.Generic.List<SidePayment>)pays[dt])
                {
                    // Skips exhausted payments and those that DTime.HasIntersection rejects
                    // against this invoice's From–To range.
                    if (sp.FreeAmount <= 0) continue;

                    if (!CMN.DTime.HasIntersection(sp.From, sp.To, From, To))
                        continue;

                    double toPay = Amount - PaidAmount;
                    // Once nothing is owed the walk stops, leaving later payments untouched.
                    if (toPay <= 0) return;
                    if (sp.FreeAmount <= toPay)
                    {
                        Payments[sp] = sp.FreeAmount;
                        // Setting UsedAmount to Amount makes FreeAmount zero, the same as using up
                        // the whole free part.
                        sp.UsedAmount = sp.Amount;
                    }
                    else
                    {
                        Payments[sp] = toPay;
                        sp.UsedAmount += toPay;
                    }
                }
            }
        }

        // Invoices sorted by code and date
        public class CodeDict_t : Dictionary<string, System.Collections.Generic.SortedList<System.DateTime, System.Collections.Generic.List<Invoice>>>
        {
            /// <summary>
            /// Indexes invoices by Code, then by due day; several invoices with the same code and
            /// day share one list.
            /// </summary>
            public CodeDict_t(System.Collections.Generic.List<Invoice> invoices)
            {
                foreach (Invoice v in invoices)
                {
                    if (!ContainsKey(v.Code)) this[v.Code] = new System.Collections.Generic.SortedList<System.DateTime, System.Collections.Generic.List<Invoice>>();
                    if (!this[v.Code].ContainsKey(v.DueDate.Date)) this[v.Code][v.DueDate.Date] = new System.Collections.Generic.List<Invoice>();

                    this[v.Code][v.DueDate.Date].Add(v);
                }
            }
        }
        public class Comparer : System.Collections.Generic.IComparer<Invoice>
        {
            public int Compare(Invoice v1, Invoice v2)
            {
                // Orders by due day first, using whole days of difference, then by a
                // culture-sensitive comparison of Code.
                int t = (int)(v1.DueDate.Date - v2.DueDate.Date).TotalDays;
                if (t == 0)
                {
                    t = System.String.Compare(v1.Code, v2.Code);
                }
                return t;
            }
        };

        /// <summary>
        /// Private invoices are loaded only if the Medicaid load succeeded; the result reports
        /// whether both steps worked.
        /// </summary>
        public static bool Load(IDbConnection conn, DTime from, DTime to, bool hideClosed, List<Invoice> result)
        {
            bool ok = MedicaidInvoices(conn, from, to, result);
            ok = ok ? PrivateInvoices(conn, from, to, result) : ok;
            return ok;
        }

        // Loads invoices from billable services, one per client, service type and month
        public static bool PrivateInvoices(IDbConnection conn, DTime from, DTime to, List<Invoice> result)
        {
            Dictionary<string, Dictionary<Service.Types, System.Collections.Generic.SortedList<System.DateTime, Invoice>>> invoices = new Dictionary<string, Dictionary<Service.Types, System.Collections.Generic.SortedList<System.DateTime, Invoice>>>();
            Client.MedDict_t clients = new Client.MedDict_t();
            ServiceSheet sheet = new ServiceSheet();

            // Its success decides whether clients and services are loaded further down.
            bool ok = MedicaidEligibility.Load(conn, true);

            // Prepare filters on clients and service subj statuses
            sheet.SSNFilter = PlanPackage.AllSSN;

            sheet.StatusFilter[ServiceInfoLine.Item.Statuses.Cancelled] = false;
            sheet.StatusFilter[ServiceInfoLine.Item.Statuses.Planned] = false;
            sheet.StatusFilter[ServiceInfoLine.Item.Statuses.Billable] = true; 

            // If SSN filter is applied, find the clients whose SSN is in the package
            if (sheet.SSNFilter.Length > 0)
            {
                Client.MedDict_t list = new Client.MedDict_t();
                ok = ok ? Client.Load(CMN.Adapt.Open, list) : ok;
                foreach (Client c in list.Values)
                {
                    // Keeps only clients whose SSN is in the package list, keyed by their Medicaid
                    // value, for the service load below.
                    if (PlanPackage.AllSSN.Contains(c.SSN)) clients[c.Medicaid] = c; 
                }
            }

            // Load services
            if (ok) sheet.Load(conn, clients, from == null ? new System.DateTime(2000, 1, 1) : from.Date, to == null ? System.DateTime.Now.AddMonths(1) : to.Date);

            // Calculate sums from services
            foreach (ServiceInfoLine tot in sheet.Calculate(new List<ServiceSheet.Statistic>()))
            {
                string ssn = tot.Customer.SSN;
                Service.Types type = tot.ServiceType;
                System.DateTime dt = tot.Date;
                // Derives the calendar month of the service: for 17 March, dtfrom is 1 March and
                // dtto is 31 March, and dtto keys the monthly invoice.
                System.DateTime dtfrom = dt.AddDays(1 - dt.Day);
                System.DateTime dtto = dtfrom.AddMonths(1).AddDays(-1);

                PlanPackage plan = PlanPackage.Find(ssn, type, dt);
                // Services with no plan package for the client, type and date add nothing to any
                // invoice.
                if (plan == null)
                {
                    continue;
                }

                if (!invoices.ContainsKey(ssn)) invoices[ssn] = new System.Collections.Generic.Dictionary<Service.Types, System.Collections.Generic.SortedList<System.DateTime, Invoice>>();
                if (!invoices[ssn].ContainsKey(type)) invoices[ssn][type] = new System.Collections.Generic.SortedList<System.DateTime, Invoice>();

                // The first service of a client, type and month creates the invoice and adds it to
                // result at once; later services only raise its Amount.
                if (!invoices[ssn][type].ContainsKey(dtto))
                {
                    invoices[ssn][type][dtto] = new Invoice();
                    result.Add(invoices[ssn][type][dtto]);

                    invoices[ssn][type][dtto].Code = ssn;
                    invoices[ssn][type][dtto].DueDate = new DTime(dtto);
                    invoices[ssn][type][dtto].From = dtfrom;
                    invoices[ssn][type][dtto].To = dtto;
                    invoices[ssn][type][dtto].Title = tot.Customer.FullName;
                }

                // PCS services bill their own ToBill value; other types are priced by the plan
                // from total units and date.
                invoices[ssn][type][dtto].Amount += (type == Service.Types.PCS) ? tot.ToBill : plan.ToBill(tot.TotalUnits, tot.Date);

                // A positive MonthLimit caps the running monthly total, so amounts added after the
                // cap is reached are dropped; zero or less means no cap.
                if (plan.MonthLimit > 0 && invoices[ssn][type][dtto].Amount > plan.MonthLimit)
                {
                    invoices[ssn][type][dtto].Amount = plan.MonthLimit;
                }
            }

            return ok;
        }

        // Loads invoices from claims
        public static bool MedicaidInvoices(IDbConnection conn, DTime from, DTime to, List<Invoice> result)
        {
            // Sums claims per remittance date; claims without a date form one group that becomes
            // the overflow invoice.
            string sql = "select sum(amount) as amount, radate from billing.all_claims {0} group by radate";
            string cond = "";

            if (from != null)
            {
                if (cond.Length > 0) cond += " and ";
                cond = cond + " radate >= " + CMN.DB.Format.Value(from);
            }

            if (to != null)
            {
                if (cond.Length > 0) cond += " and ";
                cond = cond + " radate <= " + CMN.DB.Format.Value(to);
            }

            // The null-date group is kept even when a date range is given, so undated claims are
            // still summed.
            if (cond.Length > 0)
            { cond = " where radate is null or (" + cond + ")"; }

            sql = string.Format(sql, cond);
            CMN.DBRecord.Item.List_t invoices = new CMN.DBRecord.Item.List_t();
            bool ok = CMN.DBRecord.Item.LoadList(CMN.Adapt.Select(sql), invoices);

            Invoice overflow = null;
            DTime plannedInvoices = null;
            foreach (CMN.DBRecord.Item rec in invoices)
            {
                Invoice inv = new Invoice();

                inv.Code = "medicaid";
                inv.Title = "Medicaid";
                inv.Amount = rec.getDouble("amount");

                if (rec.getDate("radate") == null)
                {
                    overflow = inv;
                    continue;
                }

                inv.DueDate = rec.getDate("radate");
                inv.From = inv.DueDate.Date;
                inv.To = inv.DueDate.Date;

                // Tracks the latest remittance date seen, which anchors the overflow date below.
                plannedInvoices = (plannedInvoices == null || plannedInvoices.Date < inv.DueDate.Date) ? inv.DueDate : plannedInvoices;
                result.Add(inv);
            }

            if (overflow != null)
            {
                // If there are last invoices, take the next wensday from the last, else take the next wensday
                if (plannedInvoices == null)
                {
                    plannedInvoices = DTime.Today;
                    // Adds (10 - weekday) mod 7 days: Monday gives 2, Sunday 3 and Wednesday 0,
                    // landing on the coming Wednesday.
                    plannedInvoices = new DTime(plannedInvoices.Date.AddDays((10 - (int)plannedInvoices.Date.DayOfWeek) % 7));
                }

                // Add artificial paiment days and "allocate" overflow between
                System.DateTime next = plannedInvoices.Date.AddDays(7);
                // Each pass overwrites the date, so the overflow ends on the last day within a
                // week from now; starting from a latest date ten days ago, it ends a week from
                // today.
                while (next <= System.DateTime.Now.AddDays(7))
                {
                    overflow.DueDate = new DTime(next);
                    overflow.From = overflow.DueDate.Date;
                    overflow.To = overflow.DueDate.Date;

                    next = next.AddDays(1);
                }

                // If the first candidate already lies beyond a week from now, the loop never runs
                // and the overflow falls back to today.
                if (overflow.DueDate == null)
                {
                    overflow.DueDate = new DTime(System.DateTime.Now.Date);
                    overflow.From = overflow.DueDate.Date;
                    overflow.To = overflow.DueDate.Date;
                }

                result.Add(overflow);
            }

            return ok;
        }
    }
}
