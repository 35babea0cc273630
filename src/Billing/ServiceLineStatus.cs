/*
 * Holds a service line's billing state as a status code plus a free-text message, and supplies
 * display titles and a filter test. Codes are grouped by tens, with the tens digit naming a group.
 * Titles builds a shared title map on first use, GetTitle falls back to the enum name for codes
 * without a title, and Contains decides whether this status passes a filter code.
 */
using System;
using System.Collections.Generic;

namespace Billing
{
    public class ServiceLineStatus
    {
        /// <summary>
        /// Contains groups codes by value divided by 10, so a new code must be numbered inside its
        /// tens group, e.g. 51 and 52 belong to group 5.
        /// </summary>
        public enum Types
        {
            All = 0,
            Unknown = 10,
            PaidFully = 20,
            FreeServices = 30,
            ToBilling = 40,
            NeverBilled = 41,
            Rebill = 42,
            MustReturnMoney = 50,
            MustReturnMoneyRateRemoved = 51,
            MustReturnMoneyUnitsRemoved = 52,
            PaidParticulary = 60,
            Denied = 70,
            NoServices = 80
        }

        /// <summary>
        /// Shared by every instance; stays null until Titles is first read.
        /// </summary>
        private static Dictionary<Types, string> titles_ = null;
        public static string GetTitle(Types t)
        {
            // Codes with no entry, such as Denied or Unknown, come back as their enum name, e.g.
            // "Denied".
            return Titles.ContainsKey(t) ? Titles[t] : t.ToString();
        }
        public static Dictionary<Types, string> Titles
        {
            get
            {
                // The map is built once, and the same dictionary is returned to every caller
                // afterwards, so a caller's change to it is seen by all later lookups.
                if (titles_ == null)
                {
                    titles_ = new Dictionary<Types, string>();
                    titles_[Types.PaidFully] = "Paid Fully";
                    titles_[Types.PaidParticulary] = "Paid Particulary";
                    titles_[Types.MustReturnMoney] = "Must Return Money";
                    titles_[Types.MustReturnMoneyRateRemoved] = "Must Return Money - Rate Erased";
                    titles_[Types.MustReturnMoneyUnitsRemoved] = "Must Return Money - Service Erased";
                    titles_[Types.NeverBilled] = "Available for Billing - Never was billed";
                    titles_[Types.ToBilling] = "Available for Billing";
                    titles_[Types.Rebill] = "Available for Billing - Rebill";
                }
                return titles_;
            }
        }
        private Types type_ = Types.Unknown;
        public Types Type
        {
            get { return type_; }
            set { type_ = value; }
        }

        private string message_;

        public string Message
        {
            get { return message_; }
            set { message_ = value; }
        }
        public ServiceLineStatus(Types type, string msg = "")
        {
            message_ = msg;
            type_ = type;
        }

        public bool Contains(Types filterType)
        {
            // A value ending in 0 is a group filter and matches any state in the same tens group,
            // e.g. ToBilling (40) matches NeverBilled (41) and Rebill (42). Any other value
            // matches only itself, e.g. Rebill (42) does not match ToBilling (40). All matches
            // every state.
            if (filterType == Types.All) return true;
            int f_supercls = ((int)filterType) / 10;
            int f_actual = (int)(filterType);
            int this_supercls = (int)(Type) / 10;
            int this_actual = (int)(Type);

            // Filter MustReturnMoney (50) against status 52 gives groups 5 and 5, so it passes;
            // against status 42 the groups differ and it fails.
            if (f_actual % 10 == 0 && this_supercls != f_supercls) return false;
            else if (f_actual % 10 != 0 && f_actual != this_actual) return false;
            return true;
        }
    }

}
