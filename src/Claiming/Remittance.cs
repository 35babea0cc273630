/*
 * Records one remittance using the same field names as RA, namely uid, radate, paid, charged and
 * the two counts, plus an x12 flag. Each property reads or writes a single field.
 */
using System;
using CMN;

namespace Claiming
{
    public class Remittance : DBItem<Remittance>
    {
        /// <summary>
        /// X12 is a plain stored flag, and nothing here derives it from the other fields.
        /// </summary>
        public bool X12
        {
            get { return getBool("x12"); }
            set { set("x12", value); }
        }

        public string UID
        {
            get { return getString("uid"); }
            set { set("uid", value); }
        }

        public DateTime Date
        {
            // As in RA, reading Date needs radate to have been set first.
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
