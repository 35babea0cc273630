/*
 * Keeps the current HtmlDocument and a store of named Item results for it. Check runs parsed
 * searches against the whole document or against named earlier results, and on success saves every
 * named result. DoAction parses short command strings and applies focus, click, event, method or
 * value to a stored item by name. A name must therefore be set by Check or Set before an action
 * can use it.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;


namespace WR
{
	public class Page
	{
		public delegate object CustomFunction(WebBrowser web, Page page);
		public interface ICustomAction
		{
			object DoAction(WebBrowser web, Page page, ref string log);
			string[] Log{get;}
			string[] Header{get;}
		}

		private HtmlDocument doc_ = null;
		/// <summary>
		/// Holds the named results that Get and DoAction read. Clear empties it, and SyncBrowser
		/// calls Clear on every completed document.
		/// </summary>
		private Dictionary<string,Item> items_ = new Dictionary<string,Item>();

		public HtmlDocument Document{get{return doc_;} set{doc_ = value;}}

		/// <summary>
		/// Builds one Item per frame of the top window, or an empty array when there are none.
		/// Document must be set first.
		/// </summary>
		public Item[] Frames
		{
			get
			{
				int cnt = doc_.Window.Frames.Count;
				List<Item> lst = new List<Item>();
				if(cnt > 0)
				{
					for(int i = 0; i < cnt; i++)
					{
						lst.Add(new Item(doc_.Window.Frames[i].Document));
					}
				}
				return lst.ToArray();
			}
		}

		public Item Doc
		{
			get{return new Item(doc_);}
		}

		public Item Get(string name)
		{
			return items_.ContainsKey(name) ? items_[name] : null;
		}
		public void Set(string name, Item it)
		{
			items_[name] = it;
		}
		public void Clear()
		{
			items_.Clear();
		}

		/// <summary>
		/// Always returns an Item. The Item is empty when there is no document or when no element
		/// has that id.
		/// </summary>
		public Item ById(string id)
		{
			var it = new Item();
			if(doc_ != null) 
			{
				var el = doc_.GetElementById(id);
				if(el != null) it.Elements.Add(el);
			}
			return it;
		}

		public bool Check(string search)
		{
			return Check(Search.FromString(search));
		}
		/// <summary>
		/// Runs searches in order. Each one starts from the whole document, from an item set
		/// earlier in this call, or from a stored item. It fails on the first empty result, or
		/// where that item is neither.
		/// </summary>
		public bool Check(List<Search> search)
		{
			// Results go here first and reach the page store only after every search passes, so a
			// failed Check leaves the stored items unchanged.
			Dictionary<string,Item> items = new Dictionary<string,Item>();
			Item item;
			Item getas;
			foreach(Search srch in search)
			{
				// An empty GetAs means the whole document. A result named earlier in this call
				// wins over a stored one with the same name.
				getas = srch.GetAs == "" ? Doc : (items.ContainsKey(srch.GetAs) ? items[srch.GetAs] : Get(srch.GetAs));
				if(getas == null) return false;
				item = getas.search(srch);
				if( item.Length == 0) 
				{
					if(srch.Attributes.Count > 0) System.Diagnostics.Debug.Print(srch.Attributes[0].Value);
					return false;
				}
				if(srch.SetAs != "") items[srch.SetAs] = item;
			}
			if(items.Count > 0)
			{
				foreach(string s in items.Keys) Set(s,items[s]);
			}
			return true;
		}

		public object DoCustomAction(ICustomAction act, WebBrowser web, ref string log)
		{
			if(act != null) return act.DoAction(web,this,ref log);
			return null;
		}
		public object DoCustomFunction(CustomFunction func, WebBrowser web)
		{
			if(func != null) return func(web,this);
			return null;
		}

		public void DoActions(string[] actions)
		{
			foreach(string act in actions) DoAction(act);
		}
		public void DoActions(string actions)
		{
			// For example, "click: btn;;value: box abc" gives two actions, because empty pieces
			// are dropped.
			DoActions(actions.Split(new string[]{";"},StringSplitOptions.RemoveEmptyEntries));
		}
		/// <summary>
		/// Parses "cmd: name value", so "value: box abc" gives cmd value, name box and value abc.
		/// Text without a colon, or starting with one, does nothing. The form without a value
		/// always returns null.
		/// </summary>
		public object DoAction(string action)
		{
			object o = null;
			int j = action.IndexOf(":");
			if(j > 0)
			{
				string cmd = action.Substring(0,j).Trim().ToLower();
				action = action.Substring(j+1).Trim();
				j = action.IndexOf(' ');
				if(j > 0)
				{
					string getas = action.Substring(0,j).Trim();
					string value = action.Substring(j).Trim();
					o = DoAction( getas, cmd, value);
				}
				else
				{
					DoAction( action, cmd, "");
				}
			}
			return o;
		}
		public object DoAction(string getas, string cmd, string value)
		{
			object o = null;
			// Unknown commands do nothing. A missing name only prints a debug message and returns
			// null.
			Item item = Get(getas.Trim());
			if(item != null)
			{
				switch(cmd.Trim().ToLower())
				{
				case "focus":
					item.Focus();
					break;
				case "click":
					item.Click();
					break;
				case "event":
					item.Event(value);
					break;
				case "method":
					o = item.Method(value);
					break;
				case "value":
					item.set_val(value);
					break;
				}
			}
			else
			{
				System.Diagnostics.Debug.Print("Error: element "+getas+" not found");
			}
			return o;
		}

	}
}
