/*
 * A client row of the client table. Load fills a caller's dictionary with every client, keyed by
 * Medicaid ID.
 */
using System.Collections.Generic;
using System.Data;
using CMN;

namespace Billing
{
    public class Client : DBItem<Client>
    {
        public class MedDict_t : Dictionary<string, Client> { }

        /// <summary>Every client, keyed by Medicaid ID.</summary>
        public static bool Load(IDbConnection conn, MedDict_t result)
        {
            var list = new List_t();
            bool ok = LoadList(CMN.DB.Select("select * from " + DBTable, conn), list);
            // The dictionary is not cleared first, and a Medicaid ID held twice keeps the last row
            // read. Clients are added even when ok is false.
            list.ForEach(c => result[c.Medicaid] = c);
            return ok;
        }

        public string Medicaid { get { return getString("medicaid"); } }
        /// <summary>
        /// Trim drops the trailing space when there is no middle name, so "Doe, Jane " becomes
        /// "Doe, Jane".
        /// </summary>
        public string FullName { get { return (getString("lastname") + ", " + getString("firstname") + " " + getString("middle")).Trim(); } }
        /// <summary>The client's ICD10 codes as ClientICD10.ToString writes them.</summary>
        public string ICD10 { get { return getString("icd10"); } }
    }
}
