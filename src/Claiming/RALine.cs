using System;
using System.Collections.Generic;
using System.Data;
using CMN;

namespace Claiming
{
    /// <summary>
    /// A paid or denied service line of a remittance, keyed by its claim's ICN. The regular table
    /// holds the saved remittances, kdcbilling.recent_raline the claims of the last week.
    /// </summary>
    public class RALine : DBItem<RALine>
    {
        public static List<RALine> Load(IDbConnection conn, DateTime from, DateTime to, string table)
        {
            var list = new List_t();
            LoadList(DB.Select("select * from " + table + " where servicedate >= @p0 and servicedate < @p1", conn, from.Date, to.Date.AddDays(1)), list);
            return list;
        }

        public ulong ICN { get { return getULong("icn"); } set { set("icn", value); } }
        /// <summary>The payer's error codes, comma-separated.</summary>
        public string EOB { get { return getString("eob"); } set { set("eob", value); } }
        public DTime ServiceDate { get { return getDate("servicedate"); } set { set("servicedate", value); } }
        public string Provider { get { return getString("provider"); } set { set("provider", value); } }
        public string Medicaid { get { return getString("medicaid"); } set { set("medicaid", value); } }
        public string Proc { get { return getString("proc"); } set { set("proc", value); } }
        public int Units { get { return getInt("units"); } set { set("units", value); } }
        public float Charged { get { return getFloat("charged"); } set { set("charged", value); } }
        public float Paid { get { return getFloat("paid"); } set { set("paid", value); } }
        public DTime RaDate { get { return getDate("radate"); } set { set("radate", value); } }
    }

    /// <summary>A service's prior authorization: the PA list entry that covers it.</summary>
    public class PAPA
    {
        private readonly PAProvider pa_;
        private readonly string proc_;
        public PAPA(PAProvider pa, string proc) { pa_ = pa; proc_ = proc; }

        /// <summary>The PA that covers the date and procedure, or null (PAProvider.Load first).</summary>
        public static PAPA Find(DateTime date, string medicaid, string proc)
        {
            var pa = PAProvider.Find(date, medicaid, proc);
            return pa == null ? null : new PAPA(pa, proc);
        }

        public PAProvider Provider { get { return pa_; } }
        public PAProvider PrimaryProvider { get { return pa_; } }
        public ulong PAId { get { return pa_.Id; } }
        public string MedicaidNumber { get { return pa_.PANumber; } }
        public DTime DateFrom { get { return new DTime(pa_.StartDate); } }
        public DTime DateTo { get { return new DTime(pa_.EndDate); } }
        public string DatesString { get { return DTime.IntervalText(pa_.StartDate, pa_.EndDate); } }
        /// <summary>The PA's codes for this procedure.</summary>
        public string HCPCS { get { return pa_.CodesText(proc_); } }

        public override bool Equals(object obj)
        {
            var p = obj as PAPA;
            return p != null && p.pa_ == pa_ && p.proc_ == proc_;
        }
        public override int GetHashCode() { return pa_.GetHashCode(); }
    }
}

/// <summary>A payer's error on a recent claim, by ICN.</summary>
[DBTable("kdcbilling.claim_error")]
public class ClaimError : DBItem<ClaimError>
{
    /// <summary>Error codes and their descriptions.</summary>
    public class SDict_t : Dictionary<string, string> { }

    /// <summary>Adds the errors of the claims whose service dates fall in from..to, by ICN.</summary>
    public static bool Load(IDbConnection conn, DateTime from, DateTime to, Dictionary<ulong, SDict_t> errors)
    {
        var list = new List_t();
        bool ok = LoadList(DB.Select("select * from " + DBTable + " where servicedate >= @p0 and servicedate < @p1", conn, from.Date, to.Date.AddDays(1)), list);
        foreach (var e in list)
        {
            ulong icn = e.getULong("icn");
            if (!errors.ContainsKey(icn)) errors[icn] = new SDict_t();
            errors[icn][e.getString("code")] = e.getString("description");
        }
        return ok;
    }
}
