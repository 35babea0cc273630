/*
 * Builds the XML request to void one claim in the constructor, writing the numeric icn as tcn and
 * the escaped provider id.
 */
using System.Security;
using System.Web;

namespace Billing
{
  public class VoidClaim
  {
    public string XML = "";

    public VoidClaim(ulong icn, string provider)
    {
      XML = string.Format("<?xml version=\"1.0\"?>" +
                          "<TODO type='void_claim'" +
                          " tcn='{0}'" +
                          " providerID='{1}'>" +
                          "</TODO>", icn, SecurityElement.Escape(provider));
    }
  }
}
