/*
 * Wraps a record whose "type" string selects one of four claim actions, and holds the eligibility
 * result and claim rows gathered for it.
 */
using CMN;
using System.Collections.Generic;
using System.Windows.Forms;

class MMISTask : Record {
   public string Provider { get { return getString("providerID"); } }
   /// <summary>
   /// Each flag is an exact match on "type", so at most one is true.
   /// </summary>
   public bool IsVoid { get { return getString("type") == "void_claim"; } }
   public bool IsView { get { return getString("type") == "view_claims"; } }
   public bool IsEligibility { get { return getString("type") == "view_eligibility"; } }
   public bool IsCreate { get { return getString("type") == "create_claim"; } }

   public Billing.MedicaidEligibility Eligibility = null;

   public List<Claim> Claims = new List<Claim>();

   public class Claim {
      public string ICN = ""; public string TCN = ""; public string MEMBER = ""; public string STATUS = ""; public string TYPE = ""; public string PROVIDER = "";
      public DTime FROM = null; public DTime TO = null; public DTime RADATE = null; public float AMOUNT = 0; public float BILLED = 0;
      /// <summary>
      /// Unlike the other strings, VOIDED starts null rather than empty.
      /// </summary>
      public string VOIDED = null;
   }
}
