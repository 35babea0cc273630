// TEMPORARY scaffolding for the imports issue: the helper of that issue replaces it with the real classes and deletes this file.
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
namespace Billing
{
    public class MedicaidEligibility : CMN.DBItem<MedicaidEligibility>
    {
        public static bool Load(IDbConnection conn) { throw new NotImplementedException(); }
        public static void Reset() { }
        public bool Update(IDbConnection conn, IDbTransaction trans, ref string error) { throw new NotImplementedException(); }
        public class LockIn : CMN.DBItem<LockIn>
        {
            public static LockIn FindLockIn(DateTime date, string medicaid, string type) { return null; }
            public static LockIn From(X12N.X12Parser271.Client client, X12N.X12Parser271.LockIn lockIn) { throw new NotImplementedException(); }
            public static bool Load(IDbConnection conn) { throw new NotImplementedException(); }
            public static void Reset() { }
            public static void Add(LockIn l) { }
            public static void Delete(LockIn l) { }
            public DateTime EffectiveDate { get { throw new NotImplementedException(); } }
            public string Medicaid { get { return ""; } }
            public string LockInType { get { return ""; } }
            public string ReferenceID { get { return ""; } }
            public string To { get { return ""; } }
        }
    }
    public class ProgressForm : Form
    {
        public void SetTitle(string t) { }
        public void SetText(string t) { }
        public void SetRange(int min, int max) { }
        public void SetProgress(int v) { }
        public void Stop() { }
    }
    public class RemittancePdfParser
    {
        public RemittancePdfParser(List<string> pages) { }
        public void Parse() { }
        public List<RAClaim> Claims = new List<RAClaim>();
        public DateTime? IssueDate = null;
        public List<Claiming.RAError> Errors = new List<Claiming.RAError>();
    }
    public partial class BillingManagerForm
    {
        private Dictionary<string, string> PreParseFiles(string extension) { throw new NotImplementedException(); }
        private void SaveRemittance(X12N.X12Parser835 parser, string fileName) { throw new NotImplementedException(); }
        private void SaveRemittance(List<RAClaim> claims, DateTime issueDate, string fileName) { throw new NotImplementedException(); }
        private void SaveErrors(List<Claiming.RAError> errors) { throw new NotImplementedException(); }
    }
}
