// Stand-in for the outside CMN data layer, written for this project from its callers:
// typed records over MariaDB through MySqlConnector. The connection string is the
// "billing" entry of the program's App.config.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Reflection;
using MySqlConnector;

/// <summary>A date that can be null; Value throws when there is none.</summary>
public class DTime : IComparable<DTime>
{
    private readonly DateTime? v_;
    public DTime(DateTime? d) { v_ = d; }
    public DateTime Value { get { return v_.Value; } }
    public DateTime Date { get { return v_.Value.Date; } }
    public bool HasValue { get { return v_.HasValue; } }
    public static implicit operator DTime(DateTime? d) { return d.HasValue ? new DTime(d) : null; }
    /// <summary>By date, so that Min and Max of dates work.</summary>
    public int CompareTo(DTime other) { return Nullable.Compare(v_, other.v_); }

    /// <summary>"MM{sep}dd{sep}yyyy"; an empty string when there is no date.</summary>
    public static string ToMMddyyyy(DTime d, string sep)
    {
        return d == null || !d.HasValue ? "" : d.Value.ToString("MM'" + sep + "'dd'" + sep + "'yyyy", CultureInfo.InvariantCulture);
    }
    /// <summary>"01/01/2015-01/15/2015".</summary>
    public static string IntervalText(DateTime from, DateTime to)
    {
        return ToMMddyyyy(from, "/") + "-" + ToMMddyyyy(to, "/");
    }
    /// <summary>Like IntervalText, but one date where both ends are the same day.</summary>
    public static string IntervalTextEx(DateTime from, DateTime to)
    {
        return from.Date == to.Date ? ToMMddyyyy(from, "/") : IntervalText(from, to);
    }
}

namespace CMN
{
    /// <summary>Fields by key, case-insensitive.</summary>
    public class Record
    {
        private readonly Dictionary<string, object> values_ = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        public object this[string key]
        {
            get { object v; return values_.TryGetValue(key, out v) && !(v is DBNull) ? v : null; }
            set { values_[key] = value; }
        }
        public List<string> Keys { get { return values_.Keys.ToList(); } }

        public void set(string key, object value) { values_[key] = value; }
        public string getString(string key) { object v = this[key]; return v == null ? "" : Convert.ToString(v, CultureInfo.InvariantCulture); }
        public int getInt(string key) { object v = this[key]; return v == null || "".Equals(v) ? 0 : Convert.ToInt32(v, CultureInfo.InvariantCulture); }
        public uint getUInt(string key) { object v = this[key]; return v == null || "".Equals(v) ? 0 : Convert.ToUInt32(v, CultureInfo.InvariantCulture); }
        public ulong getULong(string key) { object v = this[key]; return v == null || "".Equals(v) ? 0 : Convert.ToUInt64(v, CultureInfo.InvariantCulture); }
        public float getFloat(string key) { object v = this[key]; return v == null || "".Equals(v) ? 0 : Convert.ToSingle(v, CultureInfo.InvariantCulture); }
        public double getDouble(string key) { object v = this[key]; return v == null || "".Equals(v) ? 0 : Convert.ToDouble(v, CultureInfo.InvariantCulture); }
        public bool getBool(string key) { object v = this[key]; return v != null && !"".Equals(v) && Convert.ToBoolean(v, CultureInfo.InvariantCulture); }
        public DTime getDate(string key)
        {
            object v = this[key];
            if (v == null || "".Equals(v)) return null;
            if (v is DTime) return (DTime)v;
            if (v is DateTime) return new DTime((DateTime)v);
            return new DTime(DateTime.Parse(Convert.ToString(v, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture));
        }
    }

    /// <summary>Names the table of a DBItem type; without it the table is billing.{class name}.</summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class DBTableAttribute : Attribute
    {
        public string Name;
        public DBTableAttribute(string name) { Name = name; }
    }

    /// <summary>A row of DBTable, saved by its auto-increment "id" column.</summary>
    public class DBItem<T> : Record where T : DBItem<T>, new()
    {
        public class List_t : List<T> { }

        public static string DBTable
        {
            get
            {
                var a = typeof(T).GetCustomAttribute<DBTableAttribute>();
                return a != null ? a.Name : "billing." + typeof(T).Name.ToLower();
            }
        }

        public ulong Id { get { return getULong("id"); } }

        /// <summary>Adds one item per row; false where the query failed (rows is null).</summary>
        public static bool LoadList(DataTable rows, List_t list)
        {
            if (rows == null) return false;
            foreach (DataRow row in rows.Rows)
            {
                var item = new T();
                foreach (DataColumn c in rows.Columns) item.set(c.ColumnName, row[c]);
                list.Add(item);
            }
            return true;
        }

        /// <summary>Inserts the item (and takes its new id) or, where it has an id, updates its row.</summary>
        public bool DBSave(IDbConnection conn, IDbTransaction trans, ref string error)
        {
            var keys = Keys.Where(k => !k.Equals("id", StringComparison.OrdinalIgnoreCase)).ToList();
            string sql = Id == 0
                ? "insert into " + DBTable + " (" + string.Join(",", keys.Select(k => "`" + k + "`")) + ") values (" + string.Join(",", keys.Select((k, i) => "@p" + i)) + ")"
                : "update " + DBTable + " set " + string.Join(",", keys.Select((k, i) => "`" + k + "`=@p" + i)) + " where id=@id";
            var args = keys.Select(k => this[k]).ToList();
            long newId;
            if (!DB.Execute(conn, trans, sql, args, Id, out newId, ref error)) return false;
            if (Id == 0) set("id", newId);
            return true;
        }

        public bool DBDelete(IDbConnection conn, IDbTransaction trans, ref string error)
        {
            long newId;
            return DB.Execute(conn, trans, "delete from " + DBTable + " where id=@id", new List<object>(), Id, out newId, ref error);
        }
    }

    public class DBRecord
    {
        /// <summary>Any row of any query.</summary>
        public class Item : DBItem<Item> { }
    }

    public static class Adapt
    {
        private static IDbConnection open_;
        /// <summary>The program's one connection, opened on first use and again if it was closed.</summary>
        public static IDbConnection Open
        {
            get
            {
                if (open_ == null) open_ = new MySqlConnection(ConfigurationManager.ConnectionStrings["billing"].ConnectionString);
                if (open_.State != ConnectionState.Open) open_.Open();
                return open_;
            }
        }
    }

    public static class DB
    {
        /// <summary>The rows of a query, with its values as parameters @p0, @p1, ...; null where it failed.</summary>
        public static DataTable Select(string query, IDbConnection conn, params object[] values)
        {
            try
            {
                using (var cmd = (MySqlCommand)conn.CreateCommand())
                {
                    cmd.CommandText = query;
                    for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("@p" + i, values[i]);
                    var table = new DataTable();
                    using (var reader = cmd.ExecuteReader()) table.Load(reader);
                    return table;
                }
            }
            catch (Exception e)
            {
                Common.Logger.Trace(e.Message);
                return null;
            }
        }
        public static DataTable QueryCommand(string query, IDbConnection conn)
        {
            return Select(query, conn);
        }
        public static IDbTransaction BeginTransaction(IDbConnection conn)
        {
            return conn.BeginTransaction();
        }

        /// <summary>Runs a statement with its values as parameters @p0, @p1, ... and @id.</summary>
        internal static bool Execute(IDbConnection conn, IDbTransaction trans, string sql, List<object> args, ulong id, out long newId, ref string error)
        {
            newId = 0;
            try
            {
                using (var cmd = (MySqlCommand)conn.CreateCommand())
                {
                    cmd.CommandText = sql;
                    cmd.Transaction = trans as MySqlTransaction;
                    for (int i = 0; i < args.Count; i++)
                    {
                        object v = args[i];
                        if (v is DTime) v = ((DTime)v).HasValue ? (object)((DTime)v).Value : null;
                        cmd.Parameters.AddWithValue("@p" + i, v ?? DBNull.Value);
                    }
                    cmd.Parameters.AddWithValue("@id", id);
                    cmd.ExecuteNonQuery();
                    newId = cmd.LastInsertedId;
                    return true;
                }
            }
            catch (Exception e)
            {
                error = e.Message;
                return false;
            }
        }

        public static class Format
        {
            /// <summary>A value as an SQL literal: dates quoted as 'yyyy-MM-dd HH:mm:ss', text quoted.</summary>
            public static string Value(object v)
            {
                if (v is DTime) v = ((DTime)v).HasValue ? (object)((DTime)v).Value : null;
                if (v == null) return "null";
                if (v is DateTime) return "'" + ((DateTime)v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
                if (v is string) return "'" + ((string)v).Replace("\\", "\\\\").Replace("'", "''") + "'";
                return Convert.ToString(v, CultureInfo.InvariantCulture);
            }
        }
    }
}
