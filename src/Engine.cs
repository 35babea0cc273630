using System.Linq;
using System.Windows.Forms;
using CMN;

public static class Engine
{
    /// <summary>Shows every provider's portal user name and password, as MMISStarter.Security reads them.</summary>
    public static void ShowAllMMISPasswords()
    {
        var list = new DBRecord.Item.List_t();
        DBRecord.Item.LoadList(DB.Select("select provider, username, password from billing.mmis_security order by provider", Adapt.Open), list);
        MessageBox.Show(string.Join("\n", list.Select(r => r.getString("provider") + ": " + r.getString("username") + " / " + r.getString("password"))), "MMIS Passwords");
    }
}
