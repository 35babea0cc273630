/*
 * Holds one line of a remittance: its status, paid and charged amounts, units, service date,
 * control and tracking numbers and the codes returned with it. Each property reads or writes
 * exactly one named field in the DBItem base. Paired Original properties keep the units, procedure
 * code and modifier separate from the current ones, so both values of each can be stored side by
 * side.
 */
using System;
using CMN;

namespace Claiming
{
    public class RemittanceDetail : DBItem<RemittanceDetail>
    {
        /// <summary>
        /// Stores the integer that ties this line to its parent remittance, and nothing here checks
        /// that the parent exists.
        /// </summary>
        public int RemittanceId
        {
            get { return getInt("remittanceid"); }
            set { set("remittanceid", value); }
        }

        public string Adjusted
        {
            get { return getString("adjusted"); }
            set { set("adjusted", value); }
        }

        /// <summary>
        /// Status is kept as a raw int and, unlike in ClaimEventService, is never cast to an enum.
        /// </summary>
        public int Status
        {
            get { return getInt("status"); }
            set { set("status", value); }
        }

        public int Units
        {
            get { return getInt("units"); }
            set { set("units", value); }
        }

        public int Originalunits
        {
            get { return getInt("originalunits"); }
            set { set("originalunits", value); }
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

        public DateTime? ServiceDate
        {
            // Unlike Remittance.Date, this date is optional: a missing servicedate reads back as
            // null through the ?. operator.
            get { return getDate("servicedate")?.Value; }
            // A null value is stored as null rather than wrapped, so it still reads back as null.
            set { set("servicedate", value.HasValue ? new DTime(value.Value) : null); }
        }

        public string ControlNumber
        {
            get { return getString("controlnumber"); }
            set { set("controlnumber", value); }
        }

        public string Medicaid
        {
            get { return getString("medicaid"); }
            set { set("medicaid", value); }
        }

        public string TrackNumber
        {
            get { return getString("tracknumber"); }
            set { set("tracknumber", value); }
        }

        public string LineControl
        {
            get { return getString("linecontrol"); }
            set { set("linecontrol", value); }
        }

        /// <summary>
        /// CAS, Remarks and MOA are each stored as one plain string, and nothing here splits or
        /// checks their contents.
        /// </summary>
        public string CAS
        {
            get { return getString("cas"); }
            set { set("cas", value); }
        }

        public string Remarks
        {
            get { return getString("remarks"); }
            set { set("remarks", value); }
        }

        public string Provider
        {
            get { return getString("provider"); }
            set { set("provider", value); }
        }

        public string MOA
        {
            get { return getString("moa"); }
            set { set("moa", value); }
        }

        public string ProcedureCode
        {
            get { return getString("procedurecode"); }
            set { set("procedurecode", value); }
        }

        public string OriginalProcedureCode
        {
            get { return getString("originalprocedurecode"); }
            set { set("originalprocedurecode", value); }
        }

        public string Modifier
        {
            get { return getString("modifier"); }
            set { set("modifier", value); }
        }

        public string OriginalModifier
        {
            get { return getString("originalmodifier"); }
            set { set("originalmodifier", value); }
        }

    }
}
