using System;
using System.Linq;
using System.Windows.Forms;
using CMN;

/// <summary>
/// Starts the MMIS robot for the provider id given on the command line, and holds the providers'
/// portal logins (billing.mmis_security).
/// </summary>
public static class MMISStarter
{
    [STAThread]
    static void Main(string[] args)
    {
        Application.EnableVisualStyles();
        Application.Run(new MMIS.RobotWindow(args[0]));
    }

    /// <summary>The provider's portal user name and password; two empty strings where it has none.</summary>
    public static string[] Security(string provider)
    {
        var list = new DBRecord.Item.List_t();
        DBRecord.Item.LoadList(DB.Select("select username, password from billing.mmis_security where provider = @p0", Adapt.Open, provider), list);
        return list.Any() ? new[] { list[0].getString("username"), list[0].getString("password") } : new[] { "", "" };
    }
}
