/*
 * Stores a remittance advice's UID, date, paid and charged totals and their counts as named fields
 * in the DBItem base, with each property reading and writing one field.
 */
using System;
using CMN;

namespace Claiming
{
    public class RA : DBItem<RA>
    {
        public string UID
        {
            get { return getString("uid"); }
            set { set("uid", value); }
        }

        public DateTime Date
        {
            // Expects radate to hold a date, because the getter takes Value of the stored DTime
            // directly; the setter wraps the DateTime for storage.
            get { return getDate("radate").Value; }
            set { set("radate", new DTime(value)); }
        }

        public float Paid
        {
            get { return getFloat("paid"); }
            set { set("paid", value); }
        }

        public float Charged
        {
            get { return getFloat("charged"); }
            set { set("charged", value); }
        }

        public int PaidCount
        {
            get { return getInt("paidcount"); }
            set { set("paidcount", value); }
        }

        public int ChargedCount
        {
            get { return getInt("chargedcount"); }
            set { set("chargedcount", value); }
        }

    }
}
