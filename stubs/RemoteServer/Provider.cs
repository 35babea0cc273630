// Stand-in for the provider directories of the outside remote servers (KDC and TELBELIA),
// written for this project from its callers: both list the providers of the local
// database's billing.remote_provider table.
using System.Collections.Generic;
using CMN;

namespace KDC.RemoteServer
{
    [DBTable("billing.remote_provider")]
    public class Provider : DBItem<Provider>
    {
        public string ProviderId { get { return getString("provider_id"); } }
        public string GroupId { get { return getString("group_id"); } }
        public string TINNumber { get { return getString("tin"); } }
        /// <summary>The national provider id (NPI).</summary>
        public string National { get { return getString("national"); } }
        public string Name { get { return getString("name"); } }

        /// <summary>Read on first use.</summary>
        public static List<Provider> All
        {
            get
            {
                if (all_ == null)
                {
                    var list = new List_t();
                    LoadList(DB.Select("select * from " + DBTable, Adapt.Open), list);
                    all_ = list;
                }
                return all_;
            }
        }
        private static List<Provider> all_;
    }
}

namespace TELBELIA.RemoteServer
{
    /// <summary>The same directory as KDC's.</summary>
    public class Provider : KDC.RemoteServer.Provider { }
}
