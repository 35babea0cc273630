/*
 * Builds the XML request for creating one claim, entirely inside the constructor, and leaves it in
 * the public XML field for the caller to read. Free-text inputs go through SecurityElement.Escape,
 * dates are rendered through DTime.ToMMddyyyy, and the amount, sex code and diagnosis list are
 * normalised before being placed into a single string.Format template.
 */
using System;
using System.Security;
using System.Web;
using System.Collections.Generic;

namespace Billing
{
  public class CreateClaim
  {
    /// <summary>
    /// Stays "U" unless the constructor receives sex code 1 (becomes "M") or 2 (becomes "F").
    /// </summary>
    private string sex_ = "U";
    private bool signatureFile_ = true;
    public string XML = "";

    public CreateClaim(string pa,
                       string memberID,
                       string lastName,
                       string firstName,
                       float amount,
                       string refNumber,
                       string providerId,
                       string renProviderId,
                       string refProviderId,
                       DTime birth,
                       DTime from,
                       DTime to,
                       string mod1,
                       string proccode,
                       uint sex,
                       string[] diaglist,
                       string lt,
                       uint units
                       )
    {
      // Account is the provider id, a dash and the birth date with no separator; it is escaped
      // later along with the other attributes.
      string account = string.Format("{0}-{1}", providerId, DTime.ToMMddyyyy(birth, ""));
      // Forces at least two integer digits and exactly two decimals, with a dot even in cultures
      // that use a comma: 5.5 gives "5.5", gains a leading zero to "05.5", then a trailing zero to
      // "05.50"; 120 becomes "120.00"; zero is "00.00".
      var amounts = amount == 0 ? "00.00" : string.Format("{0}", amount).Replace(",", ".");
      if (!amounts.Contains(".")) amounts += ".00";
      while (amounts.IndexOf('.') < 2) amounts = @"0" + amounts;
      while (amounts.IndexOf('.') > amounts.Length-3) amounts = amounts + @"0";
      if (sex == 1) 
      {
        sex_ = "M";
      } else if (sex == 2) 
      {
        sex_ = "F";
      }
      List<string> diaglist2 = new List<string>();
      // Trims each entry in the caller's own array, drops entries with an inner space, and numbers
      // the kept ones from 1 without gaps, so ["A1", "B 2", "C3"] yields diagnosis1='A1'
      // diagnosis2='C3'.
      for (var i = 0; i < diaglist.Length; ++i)
      {
          diaglist[i] = diaglist[i].Trim();
          if (diaglist[i].Contains(" ")) continue;
          diaglist2.Add(string.Format("diagnosis{0}='{1}'", diaglist2.Count + 1, SecurityElement.Escape(diaglist[i])));
      }

      // Placeholder numbers do not follow attribute order (pa is {19}), so a new attribute needs
      // the next free index and a matching argument appended at the end of the list.
      XML = string.Format("<?xml version=\"1.0\"?>" +
                          "<TODO type='create_claim'" + 
                          " uid='{0}'" +
                          " pa='{19}'" +
                          " memberID='{1}'" +
                          " account='{2}'" +
                          " fromDate='{3}'" +
                          " throughDate='{4}'" +
                          " providerID='{5}'" +
                          " refProviderID='{6}'" +
                          " refNumber='{7}'" +
                          " renProviderID='{8}'" +
                          " birth='{9}'" +
                          " lastname='{10}'" +
                          " firstname='{11}'" +
                          " amount='{12}'" +
                          " proccode='{13}'" +
                          " mod1='{14}'" +
                          " sex='{15}'" +
                          " {16}" +
                          " leveltext='{17}'" +
                          " units='{18}'" +
                          "></TODO>"
                          , ""
                          , SecurityElement.Escape(memberID)
                          , SecurityElement.Escape(account)
                          , DTime.ToMMddyyyy(from, "/")
                          , DTime.ToMMddyyyy(to, "/")
                          , SecurityElement.Escape(providerId)
                          , SecurityElement.Escape(refProviderId)
                          , SecurityElement.Escape(refNumber)
                          , SecurityElement.Escape(renProviderId)
                          , DTime.ToMMddyyyy(birth, "/")
                          , SecurityElement.Escape(lastName)
                          , SecurityElement.Escape(firstName)
                          , amounts
                          , SecurityElement.Escape(proccode)
                          , SecurityElement.Escape(mod1)
                          , sex_
                          , string.Join(" ", diaglist2.ToArray())
                          , SecurityElement.Escape(lt)
                          , units
                          , SecurityElement.Escape(pa)
                          );
    }
  }
}
