/*
 * Drives a WebBrowser from a script that runs on its own thread. Script methods such as Do, Check,
 * GetAttr and Goto place one request in the customaction or customfunction field, then spin
 * Application.DoEvents. They stop spinning once ontimer, which the DefBrowser form is given as its
 * timer callback, runs the request against the shared Page, stores the result and clears the
 * field. ontimer skips this work while a page is loading, within one second of the last completed
 * document, or while it is already running. Start must come first: it hooks the browser events
 * that keep the Page's document current, then launches the script after a one-second delay.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Windows.Forms;

using TELBELIAUtils;
using KDCFTPUtils;
using Utils;
using Common;
using WebRobot;

namespace WR
{
	public class SyncBrowser
	{
		public string Title{get{return title_;} set{title_ = value;}}
		private string title_ = "";
		protected System.Windows.Forms.WebBrowser web_ = null;
		private Page page = new Page();
		private Thread thread = null;
		/// <summary>
		/// Set on each DocumentCompleted. Wait, Goto and ontimer count seconds from it.
		/// </summary>
		private DateTime lastComplete_ = DateTime.Now;
		public ListBox LogBox = null;
		public Control TitleBox = null;
		private List<string> logs = new List<string>();
		private Page.CustomFunction ontimerFunction = null;
		private bool doingtimer_ = false;
		/// <summary>
		/// These are handoff slots. A non-null customaction or customfunction is pending work, and
		/// the waiting script method returns once ontimer has set the matching result and nulled
		/// the slot. There is one slot of each kind, so only one request can be pending at a time.
		/// </summary>
		private object customaction_result = null;
		private Page.ICustomAction customaction = null;
		private object customfunction_result = null;
		private string action_check = null;
		private Page.CustomFunction customfunction = null;
		public bool MustToQuit = false;

		public void Abort()
		{
			if(thread != null) thread.Abort();
		}

		public void Log(string txt)
		{
			// Locked because the script thread adds lines while ontimer drains them into LogBox.
			lock(logs) logs.Add(txt);
		}
		public void Log(string[] txt)
		{
			foreach(string s in txt) Log(s);
		}
		public void OnTimerAction(Page.CustomFunction func)
		{
			ontimerFunction = func;
		}

		protected WebRobot.DefBrowser frm_ = null;
		private System.Threading.Timer tmr = null;
		/// <summary>
		/// False while a load reports progress strictly between 0 and 100 percent. ontimer does no
		/// work then.
		/// </summary>
		private bool completed_ = true;
		private double progress_ = 0;

		public string GetValue(string name)
		{
			return GetAttr(name,"value");
		}

		public string GetAttr(string name, string attr)
		{
			customaction = new GetAttribute(name,attr);
			while(customaction != null) Application.DoEvents();
			// Gives "" when the attribute could not be read, for example when the named item is
			// missing or holds more than one element.
			return customaction_result == null ? "" : customaction_result as string;
		}
		public object Do(Page.CustomFunction func)
		{
			customfunction = func;
			while(customfunction != null) Application.DoEvents();
			return customfunction_result;
		}
		public object Do(Page.ICustomAction act)
		{
			return Do(act,null);
		}
		public object Do(Page.ICustomAction act, string check)
		{
			// Set before customaction so that ontimer already sees the check when it picks the
			// action up.
			action_check = check;
			customaction = act;
			while(customaction != null) Application.DoEvents();
			return customaction_result;
		}
		public object Do(string actions)
		{
			customaction = new DoActions(actions);
			while(customaction != null) Application.DoEvents();
			return customaction_result;
		}
		public bool Check(string check)
		{
			return Check(check,1,0);
		}
		/// <summary>
		/// Tries up to count times, sleeping wait seconds after each failure. For example, count 3
		/// and wait 2 means at most three checks and six seconds asleep. With count 0 or less
		/// nothing runs, and the result of the previous request decides.
		/// </summary>
		public bool Check(string check, int count, int wait)
		{
			while(count > 0)
			{
				customaction = new CheckAction("ok",check);
				while(customaction != null) Application.DoEvents();
				if(customaction_result == "ok") break;
				Thread.Sleep(wait*1000);
				--count;
			}
			return customaction_result == "ok";
		}
		public string Check(Dictionary<string,string> check)
		{
			return Check(check,1,0);
		}
		/// <summary>
		/// Returns the name of the first check that passes, or "" when none passed within count
		/// tries.
		/// </summary>
		public string Check(Dictionary<string,string> check, int count, int wait)
		{
			while(count > 0)
			{
				customaction = new CheckAction(check);
				while(customaction != null) Application.DoEvents();
				if(customaction_result != null) break;
				Thread.Sleep(wait*1000);
				--count;
			}
			return customaction_result == null ? "" : customaction_result as string;
		}
		/// <summary>
		/// A single string is named "ok". Otherwise names and checks alternate, so
		/// ("a","x","b","y") gives a=&gt;x and b=&gt;y. An odd count above one throws
		/// IndexOutOfRangeException.
		/// </summary>
		public string Check(int count, int wait, params string[] check)
		{
			var dict = new Dictionary<string,string>();
			if(check.Length == 1) dict["ok"] = check[0];
			else
			{
				for(int i = 0; i < check.Length; i += 2)
					dict[check[i]] = check[i+1];
			}
			return Check(dict,count,wait);
		}
		/// <summary>
		/// The second loop measures from the latest DocumentCompleted, whichever page that came
		/// from.
		/// </summary>
		public void Goto(string url, int wait)
		{
			customaction = new GotoAction(url);
			while(customaction != null) Application.DoEvents();
			while((DateTime.Now-lastComplete_).TotalSeconds < wait) Application.DoEvents();
		}
		public void Wait(int wait)
		{
			while((DateTime.Now-lastComplete_).TotalSeconds < wait) Application.DoEvents();
		}
		public void ontimer(bool restart = false)
		{
			if(MustToQuit)
			{
				if(frm_ != null) frm_.Close();
			}

			if(!completed_)
			{
				Log("not completed");
				return;
			}

			// The timer function runs on every tick that passes the loading gate, before the
			// one-second and re-entry gates are checked.
			if(ontimerFunction != null) ontimerFunction(web_,page);
			if((DateTime.Now-lastComplete_).TotalSeconds < 1) return;

			// Guards against re-entry. Every path below that leaves the method clears this flag
			// again.
			if(doingtimer_) return;
			doingtimer_ = true;

            if (LogBox != null)
			{
				// Oldest lines are inserted at index 0 one by one, so the newest line ends up at
				// the top of the list.
				lock(logs) while(logs.Count > 0) 
				{
					LogBox.Items.Insert(0,logs[0]);
					logs.RemoveAt(0);
				}
			}
			ResetTitle();
			string err;
			try
			{
				if(customaction != null)
				{
					// With a check set, the action is repeated on the next ticks, once the page has
					// settled, until the check passes, and the script stays blocked until then.
					Log(customaction.Header);
					err = "";
					customaction_result = page.DoCustomAction(customaction,web_,ref err);
					Log("result: "+(customaction_result==null? "null" : customaction_result.ToString()));
					if(action_check != null && !page.Check(Search.FromString(action_check))) { doingtimer_ = false; return; }
					customaction = null;
					action_check = null;
				}
				if(customfunction != null)
				{
					customfunction_result = page.DoCustomFunction(customfunction,web_);
					customfunction = null;
				}
			}
			catch(Exception e)
			{
				// A failed action or function releases the waiting script with a null result.
				Log(e.Message);
				customaction_result = customfunction_result = null;
				customaction = null; action_check = null; customfunction = null;
			}
			doingtimer_ = false;
		}
		public void SetTitle(string t)
		{
			if(TitleBox != null) TitleBox.Text = Title+" - "+t;
		}
		/// <summary>
		/// Creates and shows a DefBrowser wired to ontimer, but only when no form is attached yet.
		/// </summary>
		public void Start(ThreadStart func)
		{
			if(frm_ == null) 
			{
				frm_ = new WebRobot.DefBrowser();
				frm_.ontimer = new WebRobot.DefBrowser.OnTimer(ontimer);
				frm_.Show();
			}
			Start(frm_,func);
		}
		public void Quit()
		{
			if(thread != null)
			{
				thread.Abort();
			}
		}

		/// <summary>
		/// An earlier frm_ is kept, but the title box, log box and browser come from the form
		/// passed in.
		/// </summary>
		public void Start(WebRobot.DefBrowser frm, ThreadStart func)
		{
			if(frm_ == null)
			{
				frm_ = frm;
				frm_.ontimer = new WebRobot.DefBrowser.OnTimer(ontimer);
			}
			frm_.CloseAction = new DefBrowser.OnClose(Quit);
			TitleBox = frm;
			LogBox = frm.log;
			Start(frm.web,func);
		}
		public void Start(System.Windows.Forms.WebBrowser web, ThreadStart func)
		{
			// Events are hooked only for the first browser. Later calls just schedule another
			// script.
			if(web_ == null)
			{
				web_ = web;
				web_.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(DocumentCompleted);
				web_.Navigating += new System.Windows.Forms.WebBrowserNavigatingEventHandler(Navigating);
				web_.ProgressChanged += new System.Windows.Forms.WebBrowserProgressChangedEventHandler(ProgressChanged);
			}
            // This is a one-shot timer: it first runs after 1000 ms, and a period of -1 stops
            // repeats.
            tmr = new System.Threading.Timer(new TimerCallback(init),func,1000,-1);
		}

		private void init(object o)
		{
			// Each call starts a new thread and replaces thread, so Abort and Quit reach only the
			// latest script.
			thread = new Thread((o as ThreadStart).Invoke);
			thread.Start();
		}

		private void ProgressChanged(object sender, WebBrowserProgressChangedEventArgs e)
		{
			// Gives a whole-number percent, so 50 of 200 gives 25, and a zero maximum gives 0.
			progress_ = (e.MaximumProgress == 0 ? 0 : (100*e.CurrentProgress/e.MaximumProgress));
			completed_ = (progress_ == 0 || progress_ == 100);
			ResetTitle();
		}

		private void ResetTitle()
		{
			string sttl = DateTime.Now.ToString()+"   "+progress_+"%";
			SetTitle(sttl);
		}

		private void Navigating(object sender, WebBrowserNavigatingEventArgs e)
		{
			e.Cancel = false;
			ResetTitle();
		}

		private void DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
		{
			completed_ = true;
			// Stored items belong to the previous document, so they are dropped before the new one
			// is attached.
			page.Clear();
			page.Document = web_.Document;
			Log("navigated: "+page.Document.Url.AbsoluteUri);
			lastComplete_ = DateTime.Now;
			ResetTitle();
		}

		/// <summary>
		/// Reads the attribute only when the stored item holds exactly one element. Otherwise it
		/// returns null.
		/// </summary>
		private class GetAttribute : Page.ICustomAction
		{
			public string[] Header{get{return new string[]{String.Format("get attr: {0} of {1}",attr_,name_)};}}
			public string[] Log{get{return new string[0];}}
			private string name_ = "";
			private string attr_ = "";
			public GetAttribute(string name, string attr)
			{
				attr_ = attr;
				name_ = name;
			}
			public object DoAction(System.Windows.Forms.WebBrowser web, Page page, ref string log)
			{
				Item item = page.Get(name_);
				if(item != null && item.Length == 1) return item.Attr(attr_);
				return null;
			}
		}

		/// <summary>
		/// A single action returns its result. Several actions run in order and null is returned.
		/// </summary>
		private class DoActions : Page.ICustomAction
		{
			public string[] Header{get{return new string[]{String.Format("action: {0}",String.Join(",",actions_.ToArray()))};}}
			public string[] Log{get{return new string[0];}}
			private List<string> actions_ = new List<string>();
			public DoActions(string actions)
			{
				string[] a = actions.Split(new string[]{";"},StringSplitOptions.RemoveEmptyEntries);
				if(a.Length > 0) actions_.AddRange(a);
			}
			public object DoAction(System.Windows.Forms.WebBrowser web, Page page, ref string log)
			{
				object o = null;
				if(actions_.Count == 1)
				{
					o = page.DoAction(actions_[0]);
				}
				else page.DoActions(actions_.ToArray());
				return o;
			}
		}

		/// <summary>
		/// Tries the named search lists in dictionary order and returns the first name whose list
		/// passes, or null. A passing list also saves its named results in the Page store.
		/// </summary>
		private class CheckAction : Page.ICustomAction
		{
			public string[] Log{get{return log_.Split('\n');}}
			public string[] Header{get{return info_.ToArray();}}
			private Dictionary<string,List<Search>> checks_ = new Dictionary<string,List<Search>>();
			private string log_ = "";
			private List<string> info_ = new List<string>();
			public CheckAction(string name, string check)
			{
				info_.Add("wait for "+name+"=>"+check);
				checks_.Add(name,Search.FromString(check));
			}
			public CheckAction(Dictionary<string,string> check)
			{
				foreach(string n in check.Keys)
				{
					info_.Add("wait for "+n+"=>"+check[n]);
					checks_.Add(n,Search.FromString(check[n]));
				}
			}
			public object DoAction(System.Windows.Forms.WebBrowser web, Page page, ref string log)
			{
				object o = null;
				List<string> log1 = new List<string>();
				DateTime tic = DateTime.Now;
				if(checks_.Count > 0)
				{
					foreach(string s in checks_.Keys)
					{
						if(page.Check(checks_[s]))
						{
							o = s;
							break;
						}
					}
				}
				return o;
			}
		}
		private class GotoAction : Page.ICustomAction
		{
			private string url_ = "";
			public GotoAction(string url)
			{
				url_ = url;
			}
			public string[] Header{get{return new string[]{String.Format("goto: {0}",url_)};}}
			public string[] Log{get{return new string[0];}}
			public object DoAction(System.Windows.Forms.WebBrowser web, Page page, ref string log)
			{
				// Only starts navigation. The load finishes later through DocumentCompleted, which
				// updates the Page's document.
				web.Navigate(url_);
				return null;
			}
		}

	}
}
