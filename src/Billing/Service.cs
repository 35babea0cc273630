using System;
using System.Collections.Generic;
using System.Data;
using CMN;

namespace Billing
{
    /// <summary>
    /// A service given to a client on one day, as a service database holds it.
    /// </summary>
    public class Service : DBItem<Service>
    {
        public enum Types { None, ADH, PCS, HDM }
        public enum Statuses { Planned = 1, Billable = 2, Cancelled = 3 }

        /// <summary>
        /// Reads the services of one service database (DB) in a date range; provider and medicaid
        /// narrow it where they are not null.
        /// </summary>
        public class Loader
        {
            public delegate List<Service> LoadFunc(string db, DateTime from, DateTime to, IDbConnection conn, string provider, string medicaid);
            public LoadFunc Func;
            public string DB;
            public Loader(string db, LoadFunc func) { DB = db; Func = func; }

            /// <summary>One loader per service database of the schema.</summary>
            public static List<Loader> All = new List<Loader> { new Loader(DBTable, Load) };
        }

        public static List<Service> Load(string db, DateTime from, DateTime to, IDbConnection conn, string provider, string medicaid)
        {
            var list = new List_t();
            LoadList(CMN.DB.Select("select * from " + db + " where servicedate between @p0 and @p1 and (@p2 is null or provider = @p2) and (@p3 is null or medicaid = @p3)",
                conn, from, to, provider, medicaid), list);
            list.ForEach(s => s.DB = db);
            return list;
        }

        public string DB { get; set; }
        public DateTime ServiceDate { get { return getDate("servicedate").Date; } }
        public string TELBELIAProviderId { get { return getString("provider"); } }
        public string Medicaid { get { return getString("medicaid"); } }
        public Procedure.Codes Proc { get { return (Procedure.Codes)Enum.Parse(typeof(Procedure.Codes), getString("proc"), true); } }
        public uint Units { get { return getUInt("units"); } }
        /// <summary>The ADH level that Rate.Get prices by.</summary>
        public uint Level { get { return getUInt("level"); } }
        public Statuses Status { get { return (Statuses)getInt("status"); } }
    }
}
