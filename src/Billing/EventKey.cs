using System;

namespace Billing
{
    /// <summary>
    /// One service day of one provider for one Medicaid ID; two keys with the same values are equal.
    /// </summary>
    public class EventKey
    {
        public DateTime Date { get; set; }
        public string Provider { get; set; }
        public string Medicaid { get; set; }

        public override bool Equals(object obj)
        {
            var k = obj as EventKey;
            return k != null && k.Date == Date && k.Provider == Provider && k.Medicaid == Medicaid;
        }
        public override int GetHashCode()
        {
            return Date.GetHashCode() ^ (Provider ?? "").GetHashCode() ^ (Medicaid ?? "").GetHashCode();
        }
    }
}
