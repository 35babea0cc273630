using System.Collections.Generic;
using System.Linq;
using CMN;

namespace Billing
{
    /// <summary>A provider of services, by the provider code that the service lines carry.</summary>
    public class ServiceProvider : DBItem<ServiceProvider>
    {
        public string Code { get { return getString("code"); } }
        public string Name { get { return getString("name"); } }

        /// <summary>The providers of the database by code, read on each use.</summary>
        public static Dictionary<string, List<ServiceProvider>> DBList
        {
            get
            {
                var list = new List_t();
                LoadList(DB.Select("select * from " + DBTable + " order by code, id", Adapt.Open), list);
                return list.GroupBy(p => p.Code).ToDictionary(g => g.Key, g => g.ToList());
            }
        }
    }
}
