using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;

namespace Billing
{
    /// <summary>
    /// A client's eligibility as a 271 reported it on one date: one row per member and date. The
    /// table is read once by Load and kept until Reset.
    /// </summary>
    public class MedicaidEligibility : CMN.DBItem<MedicaidEligibility>
    {
        private static Dictionary<string, MedicaidEligibility> all_ = null;

        public static void Reset() { all_ = null; }

        public static bool Load(IDbConnection conn)
        {
            if (all_ != null) return true;
            var list = new List_t();
            bool ok = LoadList(CMN.DB.Select("select * from " + DBTable, conn), list);
            all_ = new Dictionary<string, MedicaidEligibility>();
            list.ForEach(e => all_[e.Key] = e);
            return ok;
        }

        private string Key { get { return getString("member") + "|" + Text(this, "date"); } }

        /// <summary>
        /// Saves the eligibility, replacing the stored one of the same member and date; a stored
        /// one with the same values is left as it is.
        /// </summary>
        public bool Update(IDbConnection conn, IDbTransaction trans, ref string error)
        {
            Load(conn);
            MedicaidEligibility stored;
            if (all_.TryGetValue(Key, out stored))
            {
                if (Keys.All(k => k.Equals("id", StringComparison.OrdinalIgnoreCase) || Text(this, k) == Text(stored, k))) return true;
                set("id", stored.Id);
            }
            if (!DBSave(conn, trans, ref error)) return false;
            all_[Key] = this;
            return true;
        }

        /// <summary>A field as text, dates (DateTime, DTime or the driver's) as yyyy-MM-dd; the table holds only text and dates.</summary>
        private static string Text(CMN.Record r, string key)
        {
            if (r[key] is string) return (string)r[key];
            var date = r.getDate(key);
            return date == null || !date.HasValue ? "" : date.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
        }

        /// <summary>A provider that a client is locked in to from a date on, as a 271 reports it.</summary>
        public class LockIn : CMN.DBItem<LockIn>
        {
            private static List<LockIn> all_ = null;

            public static void Reset() { all_ = null; }

            public static bool Load(IDbConnection conn)
            {
                if (all_ != null) return true;
                var list = new List_t();
                bool ok = LoadList(CMN.DB.Select("select * from " + DBTable, conn), list);
                all_ = list.ToList();
                return ok;
            }

            /// <summary>Keeps the cache in step with a saved or deleted row; an unloaded cache reads them all at its next Load.</summary>
            public static void Add(LockIn l) { if (all_ != null) all_.Add(l); }
            public static void Delete(LockIn l) { if (all_ != null) all_.Remove(l); }

            /// <summary>The client's lock-in of the type in force on the date: the latest one begun by then and not ended before it.</summary>
            public static LockIn FindLockIn(DateTime date, string medicaid, string type)
            {
                Load(CMN.Adapt.Open);
                return all_.Where(l => l.Medicaid == medicaid && l.LockInType == type && l.EffectiveDate <= date
                    && (l.getDate("enddate") == null || l.getDate("enddate").Date >= date.Date)).OrderBy(l => l.EffectiveDate).LastOrDefault();
            }

            /// <summary>A client's lock-in; it takes effect at its start, or at the 271's date where it has none.</summary>
            public static LockIn From(X12N.X12Parser271.Client client, X12N.X12Parser271.LockIn lockIn)
            {
                var l = new LockIn();
                l.set("medicaid", client.Medicaid);
                l.set("type", lockIn.Type);
                l.set("reference", lockIn.Id);
                l.set("name", lockIn.Name);
                l.set("phone", lockIn.Phone);
                l.set("effectivedate", lockIn.StartDate ?? client.Date);
                l.set("enddate", lockIn.EndDate);
                return l;
            }

            public DateTime EffectiveDate { get { return getDate("effectivedate").Value; } }
            public string Medicaid { get { return getString("medicaid"); } }
            public string LockInType { get { return getString("type"); } }
            /// <summary>The id of the provider that the client is locked in to, as the 271 gives it.</summary>
            public string ReferenceID { get { return getString("reference"); } }
            /// <summary>The same id, which the services summary matches against provider, group and TIN numbers.</summary>
            public string To { get { return ReferenceID; } }
        }
    }
}
