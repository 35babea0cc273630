/*
 * Maps service types to Medicaid program names for the services summary's aid column.
 */
namespace Billing
{
    public static class MedicaidProvider
    {
        /// <summary>The Medicaid program name of a service type.</summary>
        public static string ToMedicaidTypeString(Service.Types type)
        {
            switch (type)
            {
                case Service.Types.ADH: return "Adult Day Health";
                case Service.Types.PCS: return "Personal Support";
                case Service.Types.HDM: return "Home Delivered Meals";
                // None and any other value give an empty name.
                default: return "";
            }
        }
    }
}
