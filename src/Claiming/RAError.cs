/*
 * Holds one remittance error as a code and a description, each kept in its own named DBItem field.
 */
using CMN;

namespace Claiming
{
    public class RAError : DBItem<RAError>
    {
        public string Code
        {
            get { return getString("code"); }
            set { set("code", value); }
        }

        public string Description
        {
            get { return getString("description"); }
            set { set("description", value); }
        }
    }
}
