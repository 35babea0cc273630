/*
 * Holds drawing attributes and a weekly service plan that maps each weekday to service codes with
 * unit counts. Pack writes each day's items as a flat code/units list under the day's number as a
 * string key, and Unpack reads that layout back into items. FindByCode filters one date's weekday
 * items by code.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Drawing.Printing;

namespace Billing
{
    public class DrawUnit
    {
        public Color BackColor = Color.White;
        public Color ForeColor = Color.Black;
        public string Text = "";
        public Font Font = null;
    }

    public class ServicePlan
    {
        public class Item
        {
            private Service.Types code_ = Service.Types.None;
            private uint units_ = 0;
            
            public Item(Service.Types code, uint units)
            {
                code_ = code;
                units_ = units;
            }
            public Service.Types Code { get { return code_; } }
            public uint Units { get { return units_; } }
        }

        /// <summary>
        /// A weekday with no key has no planned items.
        /// </summary>
        public Dictionary<DayOfWeek, List<Item>> Items = new Dictionary<DayOfWeek, List<Item>>();

        public byte[] Pack()
        {
            Utils.Record rr = new Utils.Record();
            foreach (DayOfWeek dy in Items.Keys)
            {
                // Example: Monday is 1, so its list is stored under key "1", which Unpack converts
                // back to a DayOfWeek.
                int dd = (int)dy;
                List<object> oo = new List<object>();
                foreach (Item it in Items[dy])
                {
                    // Each item becomes two consecutive entries, the code as int and then Units as
                    // uint.
                    oo.Add((int)it.Code);
                    oo.Add(it.Units);
                }
                rr[dd.ToString()] = Utils.Pack.PackTypeObjectList(oo.ToArray());
            }
            return Utils.Pack.PackRecord(rr);
        }

        public static ServicePlan Unpack(byte[] bb)
        {
            ServicePlan rr = new ServicePlan();
            Utils.Record rc = new Utils.Record();
            Utils.Pack.UnpackRecord(rc, bb);
            foreach (string xx in rc.Keys)
            {
                DayOfWeek idy = (DayOfWeek)Convert.ToInt32(xx);
                List<Item> items = new List<Item>();
                object[] oo = Utils.Pack.UnpackTypeObjectList(rc[xx] as byte[]);
                // Entries are read in code/units pairs, in the order Pack writes them.
                for (int n = 0; n < oo.Length; n += 2)
                {
                    items.Add(new Item((Service.Types)oo[n], (uint)oo[n + 1]));
                }
                rr.Items[idy] = items;
            }
            return rr;
        }

        public List<Item> FindByCode(DateTime dt, Service.Types code)
        {
            List<Item> rr = new List<Item>();
            // A weekday absent from Items yields an empty result instead of a missing-key
            // exception.
            foreach (Item it in Items.ContainsKey(dt.DayOfWeek) ? Items[dt.DayOfWeek] : new List<Item>())
            {
                if (it.Code == code) rr.Add(it);
            }
            return rr;
        }
    }
}
