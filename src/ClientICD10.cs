/*
 * Pairs an ICD10 code with a billing flag, looks up its display text through ICD10.Get on every
 * property read, and converts arrays to and from a comma-separated string in which a leading "-"
 * marks a non-billing code.
 */
using System;
using System.Collections.Generic;
using System.Linq;

public class ClientICD10 {
    private string code_ = null;
    private bool billing_ = true;
    public ClientICD10(string code, bool billing=true) {
        billing_ = billing;
        code_ = code;
    }
    /// <summary>
    /// Billing codes get a "+ " prefix and others three spaces; a code that ICD10.Get cannot
    /// resolve gives an empty string.
    /// </summary>
    public string FullName { get { ICD10 c = ICD10.Get(code_); return c == null ? "" : (billing_ ? "+ " : "   ")+ c.FullName; } }
    public string Name { get { ICD10 c = ICD10.Get(code_); return c == null ? "" : c.Name; } }
    public string PointCode { get { ICD10 c = ICD10.Get(code_); return c == null ? "" : c.PointCode; } }
    public string Code { get {return code_; } }
    public bool Billing { get { return billing_; } set { billing_ = value; } }
    public static string ToString(ClientICD10[] list) {
        string r = "";
        foreach (ClientICD10 d in list) {
            if (r != "") r += ", ";
            if (!d.Billing) r += "-";
            r += d.Code;
        }
        return r;
    }

    public static ClientICD10[] FromString(string s) {
        // For "A01, -B02" this yields A01 as billable and B02 as non-billable; repeated separators
        // produce no empty entries.
        string[] codes = s.Split(new string[] { ",", ";", " " }, StringSplitOptions.RemoveEmptyEntries);
        List<ClientICD10> l = new List<ClientICD10>();
        foreach(string rs in codes) {
            bool billable = true;
            string code = rs;
            if(rs.StartsWith("-")) {
                billable = false;
                code = code.Substring(1);
            }
            l.Add(new ClientICD10(code, billable));
        }
        return l.ToArray();
    }

    /// <summary>
    /// The match is exact and case-sensitive; it returns the first hit, or -1 when the code is
    /// absent.
    /// </summary>
    public static int IndexOf(ClientICD10[] list, string code) {
        for (int i = 0; i < list.Length; i++) {
            if (list[i].Code == code)
                return i;
        }
        return -1;
    }
}
