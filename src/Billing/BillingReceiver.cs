/*
 * Holds the claim receiver's name, city, state, zip and trading partner ID as preset public
 * fields.
 */
namespace Billing
{
    public class BillingReceiver {
        public string City = "TUCKER";
        public string Zip = "300855201";
        public string State = "GA";
        public string Name = "GEORGIA HEALTH PARTNERSHIP";
        public string TradingPartnerID = "77034";
    }
}
