/*
 * Captures a member, provider and date for an eligibility check and formats them into an XML
 * request whenever XML is read, escaping the two ids and writing the date with slashes.
 */
using System.Security;
using System.Web;

namespace Billing
{
  public class ViewEligibility
  {
    private DTime date_;
    private string provider_ = "";
    private string member_ = "";

    public ViewEligibility(string memberID,
                           string providerId,
                           DTime date)
    {
      member_ = memberID;
      provider_ = providerId;
      date_ = date;
    }

    public string XML
    {
      get
      {
        // Built on each read from the values the constructor stored.
        return string.Format("<?xml version=\"1.0\"?>" +
                             "<TODO type='view_eligibility'" +
                             "  memberID='{0}'" +
                             " providerID='{1}'" +
                             " date='{2}'>" +
                             "</TODO>"
                             , SecurityElement.Escape(member_)
                             , SecurityElement.Escape(provider_)
                             , DTime.ToMMddyyyy(date_, "/")
                             );
      }
    }
  }
}
