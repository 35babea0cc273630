/*
 * Holds the filters for a claims query and renders them as an XML request each time XML is read.
 * Setting RADATE switches the request from a date-range query to one keyed on that single date.
 */
using System.Security;
using System.Web;

namespace Billing
{
  public class ViewClaims
  {
    private string provider_ = "";
    private string member_ = "";
    private string icn_ = "";
    private DTime from_ = null;
    private DTime to_ = null;
    private DTime radate_ = null;

    /// <summary>
    /// Write-only; once set, it replaces the from/to range in the XML.
    /// </summary>
    public DTime RADATE
    {
        set { radate_ = value; }
    }

    /// <summary>
    /// Provider-only search: member id and claim number are sent as empty attributes.
    /// </summary>
    public ViewClaims(DTime from, DTime to, string providerId)
            : this("", "", from, to, providerId)
    {
    }

    public ViewClaims(string memberID,
                      string icn,
                      DTime from,
                      DTime to, 
                      string providerId)
    {
      from_ = from;
      to_ = to;
      icn_ = icn;
      member_ = memberID;
      provider_ = providerId;
    }

    public string XML
    {
      get
      {
        // With RADATE set, fromDate and throughDate are written empty; the icn value goes into the
        // tcn attribute.
        return string.Format("<?xml version=\"1.0\"?>" +
                             "<TODO type='view_claims'" +
                             "  memberID='{0}'" + 
                             " tcn='{1}'" + 
                             " fromDate='{2}'" +
                             " throughDate='{3}'" + 
                             " providerID='{4}'" +
                             " radate='{5}'>" +
                             "</TODO>"
                             , SecurityElement.Escape(member_)
                             , SecurityElement.Escape(icn_) 
                             , radate_ == null ? DTime.ToMMddyyyy(from_, "/") : ""
                             , radate_ == null ? DTime.ToMMddyyyy(to_, "/") : ""
                             , SecurityElement.Escape(provider_)
                             , DTime.ToMMddyyyy(radate_, "/")
                             );
      }
    }
  }
}
