/*
 * Holds the billing provider's name, address, contact, NPI, tax and taxonomy details as public
 * mutable fields that every new instance starts with the same preset values in.
 */
using System.Windows.Forms;

namespace Billing
{
    public class BillingProvider {
        public string Name = "Sample Community Center, INC.";
        public string Address1 = "100 Example Rd";
        public string Address2 = "";
        public string City = "SPRINGFIELD";
        public string State = "GA";
        /// <summary>
        /// Zip and Phone keep their punctuation in the stored text, so any consumer that needs
        /// digits only must strip it.
        /// </summary>
        public string Zip = "00000-0000";
        public string Phone = "(555)555-0100";
        public string Fax = "(555)555-0101";
        public string County = "SAMPLE";
        public string Contact = "JANE DOE";
        public string EMail = "contact@provider.example";
        public string NPI = "0000000000";
        public string TaxID = "000000000";
        public string TaxIdType = "E";
        public string TaxonomyCode = "261QA0600X";
    }
}
