/*
 * Automates a medical-billing web portal session for one provider on top of the generic browser
 * driver. Task rows are loaded from the billing.tasks table, and Parse turns their XML text into a
 * record of attributes plus an empty TaskResult for the caller to fill. Home is the sign-in gate
 * that every manager calls first: it either finds the provider's welcome marker or logs in with
 * stored credentials. RemitanceManager searches financial reports and follows the first remittance
 * link, and both managers are created lazily and share this browser instance.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using CMN;
using System.Xml;

namespace MMIS
{
    public class NewRobot : WR.Browser
    {
        /// <summary>
        /// Created on first access and bound to this robot, so every caller drives the same page
        /// and session.
        /// </summary>
        public RemitanceManager Remitance { get { if (remitance_ == null) remitance_ = new RemitanceManager(this); return remitance_; } }
        public EligibilityManager Eligibility { get { if (eligibility_ == null) eligibility_ = new EligibilityManager(this);  return eligibility_; } }
        /// <summary>
        /// Output container for one task: a parsed task gets a fresh, empty instance, and
        /// eligibility or claim data is added to it after processing.
        /// </summary>
        public class TaskResult
        {
            public class Claim
            {
                public string ICN = "";
                public string TCN = "";
                public string MEMBER = "";
                public string STATUS = "";
                public string TYPE = "";
                public string PROVIDER = "";
                public DTime FROM = null;
                public DTime TO = null;
                public DTime RADATE = null;
                public float AMOUNT = 0;
                public float BILLED = 0;
                public string VOIDED = null;
                public string ADJUST = null;
                public Dictionary<string, string[]> Errors = new Dictionary<string, string[]>();
                public List<string> Adjustments = new List<string>();
            }
            public Billing.MedicaidEligibility Eligibility = null;
            public List<Claim> Claims = new List<Claim>();
        }
        /// <summary>
        /// Database-backed work item whose columns are read and written through the base class's
        /// get and set helpers by column name.
        /// </summary>
        [CMN.DBTable("billing.tasks")]
        public class Task : CMN.DBItem<Task>
        {
            public CMN.Record rec = null;
            private TaskResult res = null;
            public enum Statuses
            {
                None = 0, Processed = 1, Finished = 3
            }
            public Task() { }
            /// <summary>
            /// Sort is stored as the priority; a local task is stamped with the upper-cased machine
            /// name so it can be tied to this computer.
            /// </summary>
            public Task(string xml, string provider, int sort, bool local = false)
            {
                set("task", xml);
                set("provider", provider);
                set("sort", sort);
                if (local) set("local", Environment.MachineName.ToUpper());
            }
            public string Text { get { return getString("task"); } }
            public uint Status { get { return getUInt("status"); } set { set("status", value); } }
            public uint Count { get { return getUInt("count"); } }
            public int Priority { get { return getInt("sort"); } }
            public string Provider { get { return getString("provider"); } }
            public TaskResult Result { get { return res; } }
            /// <summary>
            /// Returns the task only when exactly one row matches both id and uid; no row or
            /// several rows give null.
            /// </summary>
            public static Task Load(uint id, string uid, System.Data.IDbConnection conn)
            {
                List_t lst = new List_t();
                string query = "select * from billing.tasks where id=" + id + " and uid ";
                if (uid != null)
                    query = query + " ='" + uid.Replace("\\", "\\\\").Replace("'", "''") + "'";
                else
                    query += " is null ";
                // Takes a MySQL shared lock on the rows read, which holds until the surrounding
                // transaction ends.
                query += "  LOCK IN SHARE MODE";
                if (CMN.DBItem<Task>.LoadList(CMN.DB.QueryCommand(query, conn), lst) && lst.Count == 1)
                {
                    return lst[0];
                }
                return null;
            }
            public bool Parse()
            {
                // Cleared first so a failed parse cannot leave the previous task's data behind.
                rec = null;
                res = null;
                XmlTextReader reader = new XmlTextReader(Text, XmlNodeType.Element, null);
                // With no resolver, external DTDs and entities referenced by the task text are not
                // fetched.
                reader.XmlResolver = null;
                while (reader.Read())
                {
                    if (reader.Name.ToLower() == "todo") {
                        rec = new Record();
                        res = new TaskResult();
                        for (int i = 0; i < reader.AttributeCount; i++)
                        {
                            reader.MoveToAttribute(i);
                            rec[reader.Name] = reader.Value;
                        }
                        break;
                    }
                }
                reader.Close();
                return rec != null && res != null;
            }
            /// <summary>
            /// The type attribute selects one of four kinds; any other value, or an unparsed task,
            /// makes all four flags false.
            /// </summary>
            public bool IsVoid { get { return rec != null && rec.getString("type") == "void_claim"; } }
            public bool IsView { get { return rec != null && rec.getString("type") == "view_claims"; } }
            public bool IsEligibility { get { return rec != null && rec.getString("type") == "view_eligibility";  } }
            public bool IsCreate { get { return rec != null && rec.getString("type") == "create_claim"; } }
        }

        /// <summary>
        /// Check string for the login form; the names BUTTON, USERNAME and PASSWORD attached to its
        /// elements are the ones dologin's commands refer to.
        /// </summary>
        const string unlogged = "<input id=*_btnSignIn> BUTTON; <input id=*_txtUsername> USERNAME; <input id=*_txtPassword> PASSWORD";
        private string provider_;
        /// <summary>
        /// Builds an action command that types the provider's stored user name and password into
        /// the named fields and then clicks the button.
        /// </summary>
        private string dologin(string provider)
        {
            string[] cred = MMISStarter.Security(provider);
            return String.Format("value: USERNAME {0}; value: PASSWORD {1}; click: BUTTON", cred[0], cred[1]);
        }
        /// <summary>
        /// Selector for an acronym titled with this provider, e.g. provider 123 gives title "User
        /// Information - Provider 123".
        /// </summary>
        private string welcome { get { string welc = "User Information - Provider " + provider_; return string.Format("<acronym title={0},-html={0}>", welc); } }
        /// <summary>
        /// Returns true only when the welcome marker is finally found; a login form that never
        /// appears, or a login that fails, yields false.
        /// </summary>
        public bool Home()
        {
            // A single immediate check, so an already signed-in page costs no navigation.
            string c = Check("welcome", welcome, "unlogged", unlogged);
            if (c == "welcome") return true;
            // The random GUID query makes every sign-in URL distinct.
            Goto(signin + "?rnd=" + Guid.NewGuid().ToString(), 100);
            // Polls up to 100 times at 1000 ms intervals, about 100 seconds; if welcome is found
            // here, the login step is skipped.
            if ((c = Check(100, 1000, "welcome", welcome, "unlogged", unlogged)) == "unlogged")
            {
                Do(dologin(provider_), 200);
                c = Check(100, 1000, "welcome", welcome);
            }

            return c == "welcome";
        }
        RemitanceManager remitance_ = null;
        EligibilityManager eligibility_ = null;
        string signin = System.Configuration.ConfigurationManager.AppSettings["MMISSignIn"];
        public bool DownloadFile = false;

        public NewRobot(WebBrowser web, string provider) : base(web)
        {
            provider_ = provider;
            web.NewWindow += new CancelEventHandler(web_NewWindow);
            web.FileDownload += new EventHandler(web_FileDownload);
            web.Navigating += new WebBrowserNavigatingEventHandler(web_Navigating);
        }

        private void web_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
        }

        private void web_FileDownload(object sender, EventArgs e)
        {
        }

        private void web_NewWindow(object sender, CancelEventArgs e)
        {
            // Cancelling keeps every popup inside this control.
            e.Cancel = true;
        }

        public class RemitanceManager
        {
            NewRobot browser_ = null;
            public RemitanceManager(NewRobot browser) { browser_ = browser; }
            /// <summary>
            /// Returns whether sign-in succeeded, not whether a report was found or downloaded.
            /// </summary>
            public bool Goto(DateTime from, DateTime to, Dictionary<string, string> links)
            {
                bool signedin = browser_.Home();
                if (signedin)
                {
                    // Waits 3000 ms after the click so that the search form has time to load
                    // before the check.
                    browser_.Click("<a title*='Financial Reports',-html=*'Financial Reports'>", 3000);
                    if (browser_.Check("ok", "<select id=*'_DocType'> TYPE; <select id=*'_NumberOfRecordsDDL'> RPP;<input id=*'_FromDate'> FROM;<input id=*'_ToDate'> TO;<a id=*'_SearchButton'> BTN") == "ok")
                    {
                        browser_.Do("value: TYPE uniquevalue1", 0);
                        // Asks for 100 records per page.
                        browser_.Do("value: RPP 100", 0);

                        // Dates are sent in month-day-year order with slashes, e.g. 3 January 2024
                        // becomes 01/03/2024.
                        browser_.Do("value: FROM " + DTime.ToMMddyyyy(from, "/"), 0);
                        browser_.Do("value: TO " + DTime.ToMMddyyyy(to, "/"), 0);
                        browser_.Do("click: BTN", 200);

                        if (browser_.Check("ok", "<tr id=*'_ReportsPage__Reports_Body'> TR") == "ok")
                        {
                            // Narrows the report table to anchors whose HTML contains "Remittance
                            // Advice:" and whose outer HTML contains "DesktopModules".
                            WR.Item res = browser_.Page.Get("TR").search_tag("tr", false).search_tag("a", false).search_html("*", "Remittance Advice:").search_outer("*", "DesktopModules");
                            foreach (HtmlElement el in res.Elements)
                            {
                                string file = el.GetAttribute("href");
                                browser_.DownloadFile = true;
                                browser_.Goto(file, 100);
                                // Stops after the first matching link, so at most one file is
                                // requested per call.
                                break;
                            }

                        }
                    }

                }
                return signedin;
            }
        }
        public class EligibilityManager
        {
            NewRobot browser_ = null;
            public EligibilityManager(NewRobot browser) { browser_ = browser; }
            public bool Request(string provider, string medicaid, DateTime date)
            {
                if (browser_.provider_ != provider) return false; // not logged for this provider
                browser_.Home();
                return false;
            }
 
        }
    }

}
