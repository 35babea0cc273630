/*
 * Looks up a per-unit rate and billing modifier for a procedure code, unit count, level and
 * service date. Each computed Rate is cached in a static dictionary under a key built from all
 * inputs. Examples lists cached rates with repeated rate and modifier pairs collapsed, and Reset
 * empties the cache.
 */
using System.Collections.Generic;

namespace Billing
{
    public class Rate
    {
        public float RatePerUnit = 0;
        public string Modifier = "";

        private static Dictionary<string, Rate> all_ = new Dictionary<string, Rate>();

        public Rate(float rate, string mod) { Modifier = mod; RatePerUnit = rate; }

        public static Rate[] Examples
        {
            get
            {
                Dictionary<float, Dictionary<string, Rate>> rates = new Dictionary<float, Dictionary<string, Rate>>();
                foreach (Rate rate in all_.Values)
                {
                    if (!rates.ContainsKey(rate.RatePerUnit)) rates[rate.RatePerUnit] = new Dictionary<string, Rate>();
                    rates[rate.RatePerUnit][rate.Modifier] = rate;
                }
                List<Rate> list = new List<Rate>();
                foreach (float r in rates.Keys)
                    list.AddRange(rates[r].Values);
                return list.ToArray();
            }
        }

        public static void Reset()
        {
            all_.Clear();
        }

        private static Rate Get(string s)
        {
            return all_.ContainsKey(s) ? all_[s] : null;
        }

        public static Rate Get(Procedure.Codes proc, uint units, uint adhlevel, System.DateTime date)
        {
            // payper is 0 before a fixed cutoff date and 1 from it on; it picks between the two
            // rates of T1019 and T1021 and is part of the cache key.
            int payper = date < new System.DateTime(2014, 10, 1) ? 0 : 1;
            string key = string.Format("{0}_{1}_{2}_{3}", units, adhlevel, proc.ToString().ToLower(), payper);
            Rate r = Get(key);
            if (r != null) return r;
            float rate = 0;
            string mod = "";

            if (units > 0 && proc != Procedure.Codes.None)
            {
                switch (proc)
                {
                    case Procedure.Codes.S5101:
                        rate = 30.27f;
                        if (adhlevel == 2) mod = "TF";
                        break;

                    case Procedure.Codes.S5102:
                        if (adhlevel == 1) { rate = 50.45f; }
                        if (adhlevel == 2) { rate = 63.07f; mod = "TF"; }
                        break;

                    case Procedure.Codes.T1019:
                        // Eleven or more units give 165 or more and take the lower rate with TF;
                        // 10 units give exactly 150 and the higher rate.
                        if (units * 15 > 150) { rate = payper == 0 ? 4.21f : 4.49f; mod = "TF"; }
                        else { rate = payper == 0 ? 4.74f : 5.05f; }
                        break;

                    case Procedure.Codes.T1021:
                        // Here 6 units give 180, taking the lower rate with TF, while 5 give 150
                        // and the higher rate with U1.
                        if (units * 30 > 150) { rate = payper == 0 ? 8.41f : 8.98f; mod = "TF"; }
                        else { rate = payper == 0 ? 9.47f : 10.10f; mod = "U1"; }
                        break;

                    case Procedure.Codes.S5170:
                        rate = 6.58f;
                        break;
                }
            }
            // A zero rate, from zero units, no procedure, an unlisted code or an S5102 level other
            // than 1 or 2, returns null and is not cached.
            if (rate > 0)
            {
                r = new Rate(rate, mod);
                all_[key] = r;
            }
            return r;
        }
    }
}
