/*
 * Holds the claim submitter's name, address, contact and trading partner ID as preset public
 * mutable fields, repeating the provider's contact values.
 */
namespace Billing
{
    public class BillingSubmitter {
        public string Name = "Sample Community Center, INC.";
        public string Address1 = "100 Example Rd";
        public string Address2 = "";
        public string City = "SPRINGFIELD";
        public string State = "GA";
        public string Zip = "00000-0000";
        public string Phone = "(555)555-0100";
        public string Fax = "(555)555-0101";
        public string County = "SAMPLE";
        public string Contact = "JANE DOE";
        public string EMail = "contact@provider.example";
        public string TradingPartnerID = "000000";
        /// <summary>
        /// EIN starts as an empty string, unlike the provider's TaxID.
        /// </summary>
        public string EIN = "";
    }
}
