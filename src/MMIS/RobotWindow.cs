/*
 * Hosts a NewRobot built around the form's WebBrowser and gives it a small scripting console. The
 * constructor creates the robot with the provider string, points its log output at the log box and
 * starts it. The Run button reads the command box one line at a time, parses each line as "verb
 * [numbers]: value" and calls the matching robot method, in order, on the UI thread. Clear empties
 * the log, and other code reaches the robot and the progress bar through the two properties.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using Common;
using WR;

namespace MMIS
{
    public partial class RobotWindow : Form
    {
        NewRobot browser_ = null;
        public RobotWindow(string provider)
        {
            // InitializeComponent has to run first, because it creates web_, which the robot is
            // built around.
            InitializeComponent();
            browser_ = new NewRobot(web_, provider);
            // The log callback is set before Start, so log output produced by Start already lands
            // in teLog.
            browser_.LogFunction = new WR.Browser.LogFunc(Log);
            browser_.Start();
        }

        public NewRobot Browser { get { return browser_; } }
        public ProgressBar Progress { get { return progress; } }

        private void RobotWindow_FormClosed(object sender, FormClosedEventArgs e)
        {
        }

        private void button1_Click(object sender, EventArgs e)
        {
            browser_.Home();
        }

        private void button2_Click(object sender, EventArgs e)
        {
            teLog.Text = "";
        }

        /// <summary>
        /// Each call adds a line break and then the lines joined by line breaks, so {"a","b"}
        /// appends "\r\na\r\nb" and the log's first line is blank after Clear.
        /// </summary>
        private void Log(string[] ss)
        {
            teLog.Text += "\r\n" + string.Join("\r\n", ss);
        }

        private void button3_Click(object sender, EventArgs e)
        {
            string cmds = teCmd.Text.Trim();
            // With CRLF input every line but the last keeps a trailing '\r'; it ends up in the
            // value part, whose Trim removes it.
            string[] lines = cmds.Split('\n');
            foreach (string line in lines)
            {
                if (line.Trim().Length == 0) continue;
                int pos = line.IndexOf(':');
                // Lines without a colon, or starting with one, are skipped.
                if (pos <= 0) continue;
                // The part before the colon is lower-cased and split on single spaces, so "Check 3
                // 500: a|b" gives {"check","3","500"} with value "a|b".
                string[] ss = line.Substring(0, pos).ToLower().Split(' ');
                string val = line.Substring(pos + 1).Trim();
                if (ss.Length == 0 || val.Length == 0) continue;
                switch (ss[0])
                {
                    case "wait":
                        // Queued SendKeys input is flushed and pending messages are pumped before
                        // the refresh, then this thread blocks for the given number of
                        // milliseconds.
                        System.Windows.Forms.SendKeys.Flush();
                        System.Windows.Forms.Application.DoEvents();
                        browser_.RefreshPage();
                        System.Threading.Thread.Sleep(Convert.ToInt32(val));
                        break;
                    case "attr":
                        {
                            // The second word picks the attribute, "value" when absent; a null
                            // result is logged as the text "null".
                            string attr = (ss.Length > 1) ? ss[1] : "value";
                            string res = browser_.GetCheckedAttr(val, attr);
                            browser_.Log((res == null) ? "null" : res);
                        }
                        break;
                    case "checkattr":
                        {
                            string attr = (ss.Length > 1) ? ss[1] : "value";
                            string res = browser_.GetAttr(val, attr);
                            browser_.Log((res == null) ? "null" : res);
                        }
                        break;
                    case "do":
                        {
                            // Without a second word the count passed to Do, and below to Click, is
                            // 0.
                            int cnt = (ss.Length > 1) ? Convert.ToInt32(ss[1]) : 0;
                            browser_.Do(val, cnt);
                        }
                        break;
                    case "click":
                        {
                            int cnt = (ss.Length > 1) ? Convert.ToInt32(ss[1]) : 0;
                            browser_.Click(val, cnt);
                        }
                        break;
                    case "check":
                        {
                            // check defaults to count 1 and 1000 ms; the value is split on '|',
                            // and a single part is preceded by "ok", so "check: done" calls
                            // Check({"ok","done"}).
                            int cnt = (ss.Length > 1) ? Convert.ToInt32(ss[1]) : 1;
                            int msecs = (ss.Length > 2) ? Convert.ToInt32(ss[2]) : 1000;
                            string[] vvs = val.Split('|');
                            // A count of 1 uses the overload without count and milliseconds; any
                            // other count, e.g. "check 5 200: a|b", calls Check(5, 200,
                            // {"a","b"}).
                            if (cnt == 1)
                            {
                                if (vvs.Length == 1) browser_.Check(new string[2] { "ok", vvs[0] });
                                else browser_.Check(vvs);
                            }
                            else
                            {
                                if (vvs.Length == 1) browser_.Check(cnt, msecs, new string[2] { "ok", vvs[0] });
                                else browser_.Check(cnt, msecs, vvs);
                            }
                        }
                        break;
                    // Unknown verbs are ignored without a message.
                    default:
                        break;
                }
            }
        }

        private void button1_Click_1(object sender, EventArgs e)
        {
        }

        private void web__DockChanged(object sender, EventArgs e)
        {

        }

        private void RobotWindow_Load(object sender, EventArgs e)
        {

        }
    }
}
