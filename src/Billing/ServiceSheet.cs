namespace Billing
{
    public partial class ServiceSheet
    {
        /// <summary>Empties the cache of rates, so the next lines are priced anew.</summary>
        public void ResetRates()
        {
            Rate.Reset();
        }
    }
}
