using System.Collections.Generic;
using System.Data;
using System.Linq;
using CMN;

/// <summary>
/// An ICD10 diagnosis code with its name; a code marked non-billable is shown as such.
/// </summary>
public class ICD10 : DBItem<ICD10>
{
    public string Code { get { return getString("code"); } }
    public string Name { get { return getString("name"); } }
    public string PointCode { get { return getString("pointcode"); } }
    public bool Billable { get { return getBool("billable"); } }
    public string FullName { get { return Code + " " + Name + (Billable ? "" : " (non-billable)"); } }

    private static Dictionary<string, ICD10> all_ = null;

    /// <summary>The code from the table, read on first use; null for an unknown code.</summary>
    public static ICD10 Get(string code)
    {
        if (all_ == null)
        {
            var list = new List_t();
            LoadList(DB.Select("select * from " + DBTable, Adapt.Open), list);
            all_ = list.ToDictionary(c => c.Code);
        }
        ICD10 r;
        return all_.TryGetValue(code, out r) ? r : null;
    }

    /// <summary>Marks the codes non-billable in the table and in the cache; false and the error where it failed.</summary>
    public static bool AddNonBillable(IDbConnection conn, List<string> codes, ref string error)
    {
        foreach (string code in codes)
        {
            var c = Get(code);
            if (c == null) { error = "Unknown ICD10 code " + code; return false; }
            c.set("billable", false);
            if (!c.DBSave(conn, null, ref error)) return false;
        }
        return true;
    }
}
