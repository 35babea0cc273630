/*
 * Drives a WinForms WebBrowser through string commands and checks that are run against a Page
 * snapshot of the current document. Each navigation or action stores a wait in milliseconds, and
 * Wait pumps messages until DocumentCompleted has slept that wait away in 100 ms steps or an abort
 * is requested. Log lines are buffered under a mutex, and once Start has run, a one-second timer
 * drains them to LogFunction; the same timer calls Stop when an abort is pending.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Threading;
using System.Diagnostics;

using CMN;

namespace WR
{
    public class Browser
    {
        public Browser(WebBrowser web)
        {
            web_ = web;
            web_.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(DocumentCompleted);
            web_.Navigating += new WebBrowserNavigatingEventHandler(Navigating);
            web_.ProgressChanged += new WebBrowserProgressChangedEventHandler(ProgressChanged);
            // Keeps script error dialogs from blocking the automated session.
            web_.ScriptErrorsSuppressed = true;
        }
        public void Abort()
        {
            abort_ = true;
        }
        // properties
        public Page Page
        {
            get { return page_; }
        }
        /// <summary>
        /// Rebuilds the snapshot from the live document; it is called on every completed load.
        /// </summary>
        public void RefreshPage()
        {
            page_.Clear();
            page_.Document = web_.Document;
        }
        // navigate to
        public void Goto(string url, int wait = 0)
        {
            Log("goto " + url);
            wait_ = wait;
            try {
                // Any exception is only traced, so callers cannot tell a failed navigation from a
                // successful one.
                web_.Navigate(url);
                Wait();
                Log("done");
            }
            catch(Exception e) {
                Common.Logger.Trace(e.Message);
            }
            Common.Logger.Trace("o4");
        }
        /// <summary>
        /// Mutex-guarded because Wait reads this value while DocumentCompleted counts it down.
        /// </summary>
        private int wait_ { get { waitmut_.WaitOne(); int t = wt_; waitmut_.ReleaseMutex(); return t; } set { waitmut_.WaitOne(); wt_ = value; waitmut_.ReleaseMutex(); } } // stores wait timeout in msec
        // goal to wait at least for one of check items to be present max 'count' times for msecwait milliseconds each time. Returns found description or null in none found
        public string Check(int count, int msecwait, params string[] check)
        {
            // Total waiting is at most count times msecwait, e.g. 100 x 1000 ms is about 100 s.
            for (int i = 0; i < count; i++)
            {
                string t = Check(check);
                if (t != null)
                    return t;

                // Pumping messages lets DocumentCompleted refresh the page between polls.
                Application.DoEvents();
                System.Threading.Thread.Sleep(msecwait);
            }
            return null;
        }
        // check and returns first found in check string list in pairs (description=check)
        public string Check(params string[] check)
        {
            // An empty or odd-length list checks nothing and returns null. Pairs are tried in
            // order, so when several are present the earliest listed wins.
            if (check.Length > 0 && check.Length % 2 == 0)
                for (int i = 0; i < check.Length; i+=2)
                {
                    Log("check " + check[i+1]);
                    try
                    {
                        if (page_==null)
                            Log("page is null");
                        else
                        if (page_.Check(check[i + 1]))
                        {
                            Log("found: " +  check[i]);
                            return check[i];
                        }
                    }
                    catch (Exception e)
                    {
                        // A failing check is logged and the next pair is still tried.
                        Log(e.Message);
                    }
                }
            Log("none");
            return null;
        }
        // click and wait for items
        public void Click(Item link, int wait = 0)
        {
            if (link != null)
            {
                // With wait 0, Wait returns at once, without waiting for a document load.
                wait_ = wait;
                link.Click();
                Wait();
            }
        }
        public void Click(string check, int wait = 0)
        {
            // Appending " BTN" names the matched element so the following click command can target
            // it.
            if (Check("ok", check + " BTN") == "ok")
            {
                Do("click: BTN", wait);
            }
        }
        public delegate void LogFunc(string[] s);
        public LogFunc LogFunction = null;
        // execute action(s) request
        public void Do(string cmd, int wait = 0)
        {
            // The wait is set before the actions run, so a load they trigger counts it down.
            wait_ = wait;
            Log("do: " + cmd);
            try
            {
                if (page_ == null)
                    Log("page is null");
                else
                {
                    page_.DoActions(cmd);
                    Wait();
                    Log("done");
                }
            }
            catch (Exception e)
            {
                Log(e.Message);
            }
        }
        // get attribute of checked element
        public string GetCheckedAttr(string name, string attr)
        {
            // Reads from the element named by an earlier successful Check; there is no new check.
            return page_.Get(name).Attr(attr);
        }
        // get attribute of checked element
        public string GetAttr(string check, string attr)
        {
            // Uses the temporary name VVV for the matched element; returns null when the check
            // fails.
            if (Check("ok", check + " VVV") == "ok")
            {
                return page_.Get("VVV").Attr(attr);
            }
            return null;
        }

        public void Log(string txt)
        {
            logmut_.WaitOne();
            logs.Add(txt);
            logmut_.ReleaseMutex();
        }
        public void Log(string[] txt)
        {
            foreach(var t in txt)
                Log(t);
        }
        /// <summary>
        /// Returns the buffered lines and empties the buffer in one locked step, so each line is
        /// delivered once.
        /// </summary>
        public string[] TakeLog
        {
            get
            {
                List<string> list = new List<string>();
                logmut_.WaitOne();
                list.AddRange(logs);
                logs.Clear();
                logmut_.ReleaseMutex();
                return list.ToArray();
            }
        }

        protected WebBrowser web_ = null;
        public ListBox LogBox = null;
        protected bool abort_ = false;

        private int wt_ = 0;
        private Mutex waitmut_ = new Mutex();
        private string title_ = "";
        private Page page_ = new Page();
        private Mutex logmut_ = new Mutex();
        private List<string> logs = new List<string>();
        private System.Windows.Forms.Timer logTimer = new System.Windows.Forms.Timer();
        private Page.CustomFunction ontimerFunction = null;
        public Control TitleBox = null;
        private DateTime lastComplete_ = DateTime.Now;
        private bool completed_ = true;
        public string Title { get { return title_; } set { title_ = value; } }
        private double progress_ = 0;
        public void OnTimerAction(Page.CustomFunction func)
        {
            ontimerFunction = func;
        }
        public void SetTitle(string t)
        {
            if (TitleBox != null)
                TitleBox.Text = Title + " - " + t;
        }
        public virtual void Quit() { }
        public void Start()
        {
            abort_ = false;
            // Removing the handler before adding it keeps repeated Start calls from subscribing it
            // twice.
            logTimer.Tick -= new EventHandler(logTimer_Tick);
            logTimer.Tick += new EventHandler(logTimer_Tick);
            logTimer.Interval = 1000;
            logTimer.Start();
        }
        public void Stop()
        {
            // Setting the abort flag also ends any Wait or DocumentCompleted loop in progress, and
            // Quit then runs the subclass's shutdown.
            logTimer.Stop();
            Abort();
            Quit();
        }

        private void logTimer_Tick(object sender, EventArgs e)
        {
            if (abort_)
            {
                Stop();
            }
            else
            {
                string[] a_log = TakeLog;
                if (a_log.Length > 0 && LogFunction != null)
                {
                    LogFunction(a_log);
                }
            }
        }
        // change of html progress
        private void ProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
        {
            // Integer percentage, e.g. 50 of 200 gives 25; a zero maximum gives 0 and avoids
            // division by zero.
            progress_ = e.MaximumProgress == 0 ? 0 :
                100 * e.CurrentProgress / e.MaximumProgress;
            ResetTitle();
        }
        // reset title based on navigation info
        private void ResetTitle()
        {
            SetTitle(DateTime.Now.ToString() + "   " + progress_ + "%");
        }
        private void Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            e.Cancel = false;
            ResetTitle();
        }

        // mark script errors as handled
        private void Window_Error(object sender, HtmlElementErrorEventArgs e)
        {
            e.Handled = true;
        }
        // get new document as here page
        private void DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            // Runs inside Wait's DoEvents loop: it refreshes the page and then sleeps in 100 ms
            // steps until the stored wait reaches zero, which releases Wait.
            completed_ = true;
            RefreshPage();
            Log("navigated: " + page_.Document.Url.AbsoluteUri);
            lastComplete_ = DateTime.Now;
            ResetTitle();
            while (wait_ > 0 && !abort_)
            {
                System.Threading.Thread.Sleep(100);
                wait_ -= 100;
                if (wait_ < 0) wait_ = 0;
            }
        }

        /// <summary>
        /// Loops until wait_ reaches zero or an abort is requested, so a positive wait with no
        /// completed load runs until Abort or Stop.
        /// </summary>
        public void Wait()
        {
            Cursor oc = Cursor.Current;
            Cursor.Current = Cursors.WaitCursor;
            while (wait_ > 0 && !abort_)
            {
                Application.DoEvents();
            }
            Cursor.Current = oc;
        }
    }
}
