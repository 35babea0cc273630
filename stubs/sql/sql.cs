// Stand-in for the outside sql library, written for this project from its callers. The
// database that the program reaches over HTTP is, here, the same MariaDB as CMN's: a
// statement's schema__table names stand for schema.table.
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;

namespace sql
{
    public static class database
    {
        public static IDbTransaction BeginTransaction(IDbConnection conn)
        {
            return CMN.DB.BeginTransaction(conn);
        }
    }

    public class http_db
    {
        /// <summary>Runs a statement with its named values as parameters; false and the error where it failed.</summary>
        public bool Execute(string query, Dictionary<string, object> values, ref string error)
        {
            query = Regex.Replace(query, @"\b(\w+)__(\w+)\b", "$1.$2");
            try
            {
                using (var cmd = CMN.Adapt.Open.CreateCommand())
                {
                    cmd.CommandText = query;
                    foreach (var v in values ?? new Dictionary<string, object>())
                    {
                        var p = cmd.CreateParameter();
                        p.ParameterName = v.Key;
                        p.Value = v.Value;
                        cmd.Parameters.Add(p);
                    }
                    cmd.ExecuteNonQuery();
                    return true;
                }
            }
            catch (System.Exception e)
            {
                error = e.Message;
                return false;
            }
        }
    }
}
