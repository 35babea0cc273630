/*
 * Wraps a payment row from billing.side_payments, read through DBItem field accessors, which
 * invoices draw on through UsedAmount.
 */
using System.Collections.Generic;
using CMN;

namespace Billing
{
    public class SidePayment : DBItem<SidePayment>
    {
        /// <summary>
        /// UsedAmount lives only on the object, not as a row field, and starts at zero; FreeAmount
        /// is Amount minus it.
        /// </summary>
        public double UsedAmount = 0;
        public SidePayment() { }
        /// <summary>
        /// Creates a payment for the part of the invoice still unpaid, spanning the invoice's
        /// From–To period.
        /// </summary>
        public SidePayment(Invoice inv) { set("code", inv.Code); set("amount", inv.Amount - inv.PaidAmount); set("dfrom", new DTime(inv.From)); set("dto", new DTime(inv.To)); }
        public double FreeAmount { get { return Amount - UsedAmount; } }


        private static bool inited = false;
        static void init()
        { if (!inited) { DBTable = "billing.side_payments"; inited = true; } }

        public string Code { get { return getString("code"); } }
        public double Amount { get { return getDouble("amount"); } set { set("amount", value); } }
        public System.DateTime From { get { return getDate("dfrom").Date; } set { set("dfrom", new DTime(value)); } }
        public System.DateTime To { get { return getDate("dto").Date; } set { set("dto", new DTime(value)); } }

        public static bool Load(System.Data.IDbConnection conn, List_t result)
        {
            // init sets the table name once and has to run before DBTable is read to build the
            // query.
            init();
            string sql = "select * from " + DBTable;
            bool ok = LoadList(CMN.DB.Select(sql, conn), result);
            return ok;
        }

        public class CodeDict_t : Dictionary<string, System.Collections.Generic.SortedList<System.DateTime, List_t>>
        {
            public CodeDict_t() { }
            /// <summary>
            /// Groups payments by Code, then by ascending start date, with payments on the same
            /// date sharing one list.
            /// </summary>
            public CodeDict_t(List_t list)
            {
                foreach (SidePayment pay in (System.Collections.Generic.List<SidePayment>)list)
                {
                    if (!ContainsKey(pay.Code)) this[pay.Code] = new System.Collections.Generic.SortedList<System.DateTime, List_t>();
                    if (!this[pay.Code].ContainsKey(pay.From)) this[pay.Code][pay.From] = new List_t();
                    this[pay.Code][pay.From].Add(pay);
                }
            }
        }
    }
}
