/*
 * Wraps either a whole HtmlDocument or a list of HtmlElements and offers selection, reading and
 * actions over them, returning new Items so filters can be chained. search runs a parsed Search:
 * it starts from a tag lookup, or from this item when the tag is empty, and narrows the result by
 * each attribute filter in turn, every filter deciding through compare. Single-value readers
 * answer only when exactly one element is held, while setters and actions apply to all held
 * elements. Search.FromString turns a ';'-separated text of "prefix<tag attr op value, ...>suffix"
 * parts into the Search objects that drive this pipeline.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Windows.Forms;
using Common;

namespace WR
{
    /// <summary>
    /// A document-backed Item has an empty element list; tag, id and children searches then look
    /// through the document, while the other filters and actions see no elements.
    /// </summary>
    public class Item
    {
        /// <summary>
        /// True at once for a document-backed item; otherwise true when any held element has child
        /// elements, and false for an empty item.
        /// </summary>
        public bool HasChildren
        {
            get
            {
                if (doc_ != null) return true;
                foreach (HtmlElement el in Elements)
                {
                    if (el.Children.Count > 0) return true;
                }
                return false;
            }
        }
        HtmlDocument doc_ = null;
        /// <summary>
        /// Elements keep the order in which they were added; duplicates are only removed by Parent
        /// and AllParents.
        /// </summary>
        List<HtmlElement> elements_ = new List<HtmlElement>();
        public Item()
        {
        }
        public Item(HtmlElement el)
        {
            elements_.Add(el);
        }
        public Item(HtmlDocument doc)
        {
            doc_ = doc;
        }
        public List<HtmlElement> Elements { get { return elements_; } }

        /// <summary>
        /// Length counts held elements, so it is 0 for a document-backed item.
        /// </summary>
        public int Length { get { return elements_.Count; } }
        public HtmlElement First { get { return elements_.Count > 0 ? elements_[0] : null; } }
        /// <summary>
        /// An out-of-range index returns null instead of throwing.
        /// </summary>
        public HtmlElement Get(int index) { return (index >= 0 && index < elements_.Count) ? elements_[index] : null; }
        /// <summary>
        /// Each element is wrapped in its own one-element Item, so the single-value readers work on
        /// it.
        /// </summary>
        public List<Item> Items
        {
            get
            {
                List<Item> ll = new List<Item>();
                foreach (HtmlElement el in elements_)
                {
                    ll.Add(new Item(el));
                }
                return ll;
            }
        }
        public Item AllParents
        {
            get
            {
                // Walks from every element up to the root and keys the ancestors in a dictionary,
                // so an ancestor shared by several elements appears only once.
                Item item = new Item();
                Dictionary<HtmlElement, HtmlElement> dic = new Dictionary<HtmlElement, HtmlElement>();
                foreach (HtmlElement el in Elements)
                {
                    for (HtmlElement pp = el.Parent; pp != null; pp = pp.Parent)
                    {
                        dic[pp] = pp;
                    }
                }
                item.Elements.AddRange(dic.Values);
                return item;
            }
        }
        /// <summary>
        /// Recovers the opening tag by cutting the outer HTML at the last occurrence of the inner
        /// HTML: outer "&lt;b class=x&gt;hi&lt;/b&gt;" with inner "hi" gives pos 11 and "&lt;b
        /// class=x&gt;". An empty inner returns the whole outer text, and inner text not found in
        /// the outer text gives "".
        /// </summary>
        public static string FirstBracket(HtmlElement el)
        {
            string res = "";
            if (el != null)
            {
                string inner = el.InnerHtml;
                string outer = el.OuterHtml;
                if (outer == null) return "";
                if (inner == null || inner.Length == 0) return outer;
                int pos = outer.LastIndexOf(inner);
                if (pos >= 0)
                {
                    res = outer.Substring(0, pos).Trim();
                }                
            }
            return res;
        }
        /// <summary>
        /// Direct parents only, deduplicated the same way as AllParents; elements without a parent
        /// add nothing.
        /// </summary>
        public Item Parent
        {
            get
            {
                Item item = new Item();
                Dictionary<HtmlElement, HtmlElement> dic = new Dictionary<HtmlElement, HtmlElement>();
                foreach (HtmlElement el in Elements)
                {
                    if (el.Parent != null) dic[el.Parent] = el.Parent;
                }
                item.Elements.AddRange(dic.Values);
                return item;
            }
        }
        public void Event(string name)
        {
            foreach (HtmlElement el in elements_)
            {
                el.RaiseEvent(name);
            }
        }
        /// <summary>
        /// With exactly one element the member's return value is passed back; with several, the
        /// member is invoked on each and null is returned, as it is for an empty item.
        /// </summary>
        public object Method(string method, params object[] parameters)
        {
            if (elements_.Count == 1) return elements_[0].InvokeMember(method, parameters);
            foreach (HtmlElement el in elements_)
            {
                el.InvokeMember(method, parameters);
            }
            return null;
        }
        public void Focus()
        {
            foreach (HtmlElement el in elements_)
            {
                el.Focus();
            }
        }
        /// <summary>
        /// Click invokes the DOM "click" member, while OnChange raises the "onchange" event
        /// instead.
        /// </summary>
        public void Click()
        {
            this.Method("click");
        }
        public void OnChange()
        {
            Event("onchange");
        }
        public string Val()
        {
            return Attr("value");
        }
        /// <summary>
        /// Reads from the only held element and returns null when zero or several are held. The
        /// names "-text", "-html" and "-outer" map to InnerText, InnerHtml and OuterHtml; "id" and
        /// "name" use the element properties; anything else goes to GetAttribute.
        /// </summary>
        public string Attr(string attr)
        {
            string val = null;
            HtmlElement el = Length == 1 ? First : null;
            if (el != null)
            {
                switch (attr)
                {
                    case "id":
                        val = el.Id;
                        break;
                    case "name":
                        val = el.Name;
                        break;
                    case "-text":
                        val = el.InnerText;
                        break;
                    case "-html":
                        val = el.InnerHtml;
                        break;
                    case "-outer":
                        val = el.OuterHtml;
                        break;
                    default:
                        // Exceptions from GetAttribute become null, so a failed read and an
                        // ambiguous selection look alike to the caller.
                        try { val = el.GetAttribute(attr); }
                        catch (Exception) { val = null; }
                        break;
                }
            }
            return val;
        }
        /// <summary>
        /// Writes the "value" attribute on every held element; set_attr does the same for any
        /// attribute name.
        /// </summary>
        public void set_val(string val)
        {
            foreach (HtmlElement el in elements_)
            {
                el.SetAttribute("value", val);
            }
        }
        public void set_attr(string name, string val)
        {
            foreach (HtmlElement el in elements_)
            {
                el.SetAttribute(name, val);
            }
        }
        /// <summary>
        /// This and the other get_ properties return null unless exactly one element is held, as
        /// Attr does.
        /// </summary>
        public string get_html
        {
            get
            {
                HtmlElement el = Length == 1 ? First : null;
                return el == null ? null : el.InnerHtml;
            }
        }
        public string get_outer
        {
            get
            {
                HtmlElement el = Length == 1 ? First : null;
                return el == null ? null : el.OuterHtml;
            }
        }
        public string get_text
        {
            get
            {
                HtmlElement el = Length == 1 ? First : null;
                return el == null ? null : el.InnerText;
            }
        }
        public string get_id
        {
            get
            {
                HtmlElement el = Length == 1 ? First : null;
                return el == null ? null : el.Id;
            }
        }
        public string get_name
        {
            get
            {
                HtmlElement el = Length == 1 ? First : null;
                return el == null ? null : el.Name;
            }
        }

        /// <summary>
        /// Attribute types use the same names as Attr, so "-text" filters by inner text and unknown
        /// types by GetAttribute. With an empty tag on a document-backed item, only an id filter
        /// looks at the document, since the other filters iterate the held elements.
        /// </summary>
        public Item search(Search s)
        {
            Item found = (s.Tag == "") ? this : search_tag(s.Tag);
            foreach (Search.AttrSearch attr in s.Attributes)
            {
                switch (attr.Type)
                {
                    case "id":
                        found = found.search_id(attr.Oper, attr.Value);
                        break;
                    case "name":
                        found = found.search_name(attr.Oper, attr.Value);
                        break;
                    case "-text":
                        found = found.search_text(attr.Oper, attr.Value);
                        break;
                    case "-html":
                        found = found.search_html(attr.Oper, attr.Value);
                        break;
                    case "-outer":
                        found = found.search_outer(attr.Oper, attr.Value);
                        break;
                    default:
                        found = found.search_attr(attr.Type, attr.Oper, attr.Value);
                        break;
                }
            }
            return found;
        }
        /// <summary>
        /// Collects every descendant through All: the whole document for a document-backed item,
        /// otherwise the descendants of each held element appended in turn.
        /// </summary>
        public Item search_children
        {
            get
            {
                Item item = new Item();
                if (doc_ != null)
                {
                    HtmlElementCollection all = doc_.All;
                    foreach (HtmlElement el in all)
                    {
                        item.Elements.Add(el);
                    }
                }
                else
                {
                    foreach (HtmlElement root in Elements)
                    {
                        HtmlElementCollection all = root.All;
                        foreach (HtmlElement el in all)
                        {
                            item.Elements.Add(el);
                        }
                    }
                }
                return item;
            }
        }
        /// <summary>
        /// On a document the tag is looked up as given and again in upper case if nothing matched.
        /// With inframe set, each frame's document is searched the same way, recursively through
        /// nested frames, and its matches are appended after the outer document's.
        /// </summary>
        public Item search_tag(string tag, bool inframe = false)
        {
            Item item = new Item();
            if (doc_ != null)
            {
                HtmlElementCollection all = doc_.GetElementsByTagName(tag);
                if (all.Count == 0)
                {
                    all = doc_.GetElementsByTagName(tag.ToUpper());
                }
                foreach (HtmlElement el in all)
                {
                    item.Elements.Add(el);
                }
                if (inframe)
                {
                    HtmlWindow hw = doc_.Window;
                    if (hw != null)
                    {
                        foreach (object fra in hw.Frames)
                        {
                            if (fra == null) continue;
                            HtmlWindow frame = fra as HtmlWindow;
                            if (frame == null || frame.Document == null) continue;
                            Item ii = new Item(frame.Document).search_tag(tag, inframe);
                            item.Elements.AddRange(ii.Elements);
                        }
                    }
                }
                return item;
            }
            // For an element-backed item, matches under every held element are appended in turn,
            // so nested roots can yield the same element twice.
            foreach (HtmlElement el1 in Elements)
            {
                HtmlElementCollection all = el1.GetElementsByTagName(tag);
                foreach (HtmlElement el in all)
                {
                    item.Elements.Add(el);
                }
            }
            return item;
        }
        /// <summary>
        /// Walks Children depth first; a child with an empty tag name is skipped together with its
        /// whole subtree.
        /// </summary>
        public static HtmlElement[] GetByTag(HtmlElement element, string tag)
        {
            List<HtmlElement> all = new List<HtmlElement>();
            foreach (HtmlElement child in element.Children)
            {
                if (child.TagName == null || child.TagName == "")
                {
                    continue;
                }

                // The comparison ignores case, and a matching child is still searched below, so
                // nested matches follow their ancestor.
                if (child.TagName.ToUpper() == tag.ToUpper())
                    all.Add(child);
                all.AddRange(GetByTag(child, tag));

            }
            return all.ToArray();
        }
        public Item search_id(string val)
        {
            return search_id("=", val);
        }
        /// <summary>
        /// On a document every element is tested; otherwise only the held elements themselves are
        /// tested, not their descendants.
        /// </summary>
        public Item search_id(string oper, string val)
        {
            Item item = new Item();
            if (doc_ != null)
            {
                foreach (HtmlElement hed in doc_.All)
                {
                    if (compare(hed.Id, oper, val)) item.Elements.Add(hed);
                }
                return item;
            }
            foreach (HtmlElement hed in Elements)
            {
                if (compare(hed.Id, oper, val)) item.Elements.Add(hed);
            }
            return item;
        }
        public Item search_attr(string name, string val)
        {
            return search_attr(name, "=", val);
        }
        /// <summary>
        /// Filters only the held elements and traces each one's inner HTML and a separator line
        /// through Logger.
        /// </summary>
        public Item search_attr(string name, string oper, string val)
        {
            Item item = new Item();
            foreach (HtmlElement el in Elements)
            {
                Logger.Trace(el.InnerHtml == null ? "" : el.InnerHtml);
                Logger.Trace("----------------------------------------------");
                string check = el.GetAttribute(name);
                if (compare(check, oper, val)) item.Elements.Add(el);
            }
            return item;
        }
        /// <summary>
        /// A leading '!' negates the result of the rest of the operator. "" and "=" test plain
        /// equality, so two nulls match; "*=" is starts-with, "=*" ends-with and "*" contains, all
        /// false when either side is null. An unknown operator gives false, or true when negated:
        /// compare("btn-ok", "*=", "btn") is true and with "!*=" false.
        /// </summary>
        private static bool compare(string check, string oper, string val)
        {
            bool cond = false;
            string op = oper.StartsWith("!") ? oper.Substring(1) : oper;
            switch (op)
            {
                case "":
                case "=":
                    cond = (check == val);
                    break;
                case "*=":
                    cond = (check == null || val == null) ? false : check.StartsWith(val);
                    break;
                case "=*":
                    cond = (check == null || val == null) ? false : check.EndsWith(val);
                    break;
                case "*":
                    cond = (check == null || val == null) ? false : check.Contains(val);
                    break;
            }
            if (oper.StartsWith("!")) cond = !cond;
            return cond;
        }
        public Item search_html(string oper, string val)
        {
            Item item = new Item();
            foreach (HtmlElement el in Elements)
            {
                if (compare(el.InnerHtml, oper, val)) item.Elements.Add(el);

            }
            return item;
        }
        /// <summary>
        /// Compares the opening-tag text from FirstBracket, so a filter can match attributes as
        /// written in the markup.
        /// </summary>
        public Item search_bracket(string oper, string val)
        {
            Item item = new Item();
            foreach (HtmlElement el in Elements)
            {
                string str = FirstBracket(el);
                if (compare(str, oper, val)) item.Elements.Add(el);
            }
            return item;
        }
        public Item search_outer(string oper, string val)
        {
            Item item = new Item();
            foreach (HtmlElement el in Elements)
            {
                if (compare(el.OuterHtml, oper, val)) item.Elements.Add(el);
            }
            return item;
        }
        public Item search_text(string oper, string val)
        {
            Item item = new Item();
            foreach (HtmlElement el in Elements)
            {
                if (compare(el.InnerText, oper, val)) item.Elements.Add(el);
            }
            return item;
        }
        public Item search_name(string oper, string val)
        {
            Item item = new Item();
            foreach (HtmlElement el in Elements)
            {
                if (compare(el.Name, oper, val)) item.Elements.Add(el);
            }
            return item;
        }
    }
    /// <summary>
    /// One parsed selector: the text before '&lt;' (GetAs), the tag, the attribute filters and the
    /// text after the last '&gt;' (SetAs).
    /// </summary>
    public class Search
    {
        public string GetAs = "";
        public string Tag = "";
        public class AttrSearch
        {
            public string Type = "";
            public string Oper = "";
            public string Value = "";
        }
        public List<AttrSearch> Attributes = new List<AttrSearch>();
        public string SetAs = "";
        /// <summary>
        /// "a&lt;input name='q', type=text&gt;b" gives GetAs "a", SetAs "b", Tag "input" and
        /// filters name = "q" and type = "text", both with operator "=".
        /// </summary>
        public static List<Search> FromString(string srch)
        {
            List<Search> list = new List<Search>();
            string[] tok = srch.Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries);
            foreach (string ll in tok)
            {
                string str = ll.Trim();
                Search search = new Search();
                int ob = str.IndexOf("<");
                int cb = str.LastIndexOf(">");
                // A part without a '<' followed later by a '>' aborts the whole parse with an
                // empty list, dropping parts already parsed.
                if (ob >= 0 && cb > ob)
                {
                    search.GetAs = str.Substring(0, ob).Trim();
                    search.SetAs = str.Substring(cb + 1).Trim();
                    str = str.Substring(ob + 1, cb - ob - 1).Trim();
                }
                else return new List<Search>();
                // The tag is everything up to the first space; without a space the part is a bare
                // tag with no filters.
                int p = str.IndexOf(' ');
                if (p >= 0)
                {
                    search.Tag = str.Substring(0, p).Trim();
                    str = str.Substring(p).Trim();
                }
                else
                {
                    search.Tag = str.Trim();
                    str = "";
                }
                while (str.Length > 0)
                {
                    // The attribute name ends at the first '=', space, '*' or '!'; if that
                    // character comes first, parsing of this part stops.
                    p = str.IndexOfAny(new char[] { '=', ' ', '*', '!' });
                    if (p <= 0) break;
                    AttrSearch attr = new AttrSearch();
                    attr.Type = str.Substring(0, p).Trim();
                    // Consecutive operator characters and spaces are consumed with spaces dropped,
                    // so "name *= x" gives Type "name" and Oper "*=".
                    while (p < str.Length && "= *!".Contains(str[p]))
                    {
                        if (str[p] != ' ') attr.Oper += str[p];
                        ++p;
                    }
                    // A quoted value runs to the matching quote and may hold commas or spaces; an
                    // unclosed quote stops parsing, but the Search is still added with the filters
                    // read so far.
                    if (p < str.Length && (str[p] == '\'' || str[p] == '"'))
                    {
                        int end = str.IndexOf(str[p], p + 1);
                        if (end > p)
                        {
                            attr.Value = str.Substring(p + 1, end - p - 1);
                            search.Attributes.Add(attr);
                            str = str.Substring(end + 1).Trim(new char[] { ',', ' ' });
                        }
                        else break;
                    }
                    else
                    {
                        // An unquoted value runs to the next comma, and the last one takes the
                        // rest of the text.
                        int next = str.IndexOf(',', p);
                        if (next < 0)
                        {
                            attr.Value = str.Substring(p).Trim();
                            search.Attributes.Add(attr);
                            break;
                        }
                        attr.Value = str.Substring(p, next - p).Trim();
                        search.Attributes.Add(attr);
                        str = str.Substring(next + 1).Trim().Trim(new char[] { ',', ' ' });
                    }
                }
                list.Add(search);
            }
            return list;

        }

    }
}
