// Stand-in for the outside X12N library, written for this project: a parser of the
// ANSI X12 005010 835 health care claim payment/advice.
using System;
using System.Collections.Generic;
using System.Linq;
using static X12N.X12Segments;

namespace X12N
{
    public class X12Parser835
    {
        public class Line
        {
            public string ProcedureCode, Modifier, OriginalProcedureCode, OriginalModifier;
            public float Charged, Paid;
            public int Units, OriginalUnits;
            public DateTime? ServiceDate;
            public string CAS = "", Remarks = "", LineControl;
        }

        public class Claim
        {
            public string ControlNumber, Status, ICN, Medicaid, LastName, FirstName, Provider;
            public float Charged, Paid;
            public DateTime? ServiceDate;
            public string CAS = "", Remarks = "";
            public List<Line> Lines = new List<Line>();
        }

        readonly string text;

        public DateTime? PaymentDate;
        public float TotalPaid;
        public string TraceNumber, PayerName, PayeeId;
        public List<Claim> Claims = new List<Claim>();

        public X12Parser835(string text)
        {
            this.text = text;
        }

        public bool Parse()
        {
            var x12 = Read(text, "835");
            if (x12 == null)
                return false;
            Claims.Clear();
            Claim claim = null;
            Line line = null;
            foreach (var s in x12.Segments)
            {
                switch (s[0])
                {
                    case "BPR":
                        TotalPaid = Amount(Get(s, 2));
                        PaymentDate = Date(Get(s, 16)) ?? PaymentDate;
                        break;
                    case "TRN":
                        TraceNumber = Get(s, 2);
                        break;
                    case "N1":
                        if (Get(s, 1) == "PR") PayerName = Get(s, 2);
                        if (Get(s, 1) == "PE") PayeeId = Get(s, 4);
                        break;
                    case "CLP":
                        claim = new Claim { ControlNumber = Get(s, 1), Status = Get(s, 2), Charged = Amount(Get(s, 3)), Paid = Amount(Get(s, 4)), ICN = Get(s, 7) };
                        Claims.Add(claim);
                        line = null;
                        break;
                    case "NM1":
                        if (claim == null) break;
                        if (Get(s, 1) == "QC")
                        {
                            claim.LastName = Get(s, 3);
                            claim.FirstName = Get(s, 4);
                            claim.Medicaid = Get(s, 9);
                        }
                        if (Get(s, 1) == "82") claim.Provider = Get(s, 9);
                        break;
                    case "MOA":
                        if (claim != null)
                            claim.Remarks = string.Join(",", s.Skip(3).Take(5).Where(r => r.Length > 0));
                        break;
                    case "SVC":
                        if (claim == null) break;
                        var billed = x12.Components(Get(s, 1));
                        var original = Get(s, 6).Length > 0 ? x12.Components(Get(s, 6)) : billed;
                        var units = Get(s, 5).Length > 0 ? (int)Amount(Get(s, 5)) : 1;
                        line = new Line
                        {
                            ProcedureCode = Get(billed, 1), Modifier = Get(billed, 2),
                            OriginalProcedureCode = Get(original, 1), OriginalModifier = Get(original, 2),
                            Charged = Amount(Get(s, 2)), Paid = Amount(Get(s, 3)),
                            Units = units, OriginalUnits = Get(s, 7).Length > 0 ? (int)Amount(Get(s, 7)) : units
                        };
                        claim.Lines.Add(line);
                        break;
                    case "DTM":
                        var qualifier = Get(s, 1);
                        if (qualifier == "405" && claim == null) PaymentDate = PaymentDate ?? Date(Get(s, 2));
                        if (qualifier == "232" && claim != null && line == null) claim.ServiceDate = Date(Get(s, 2));
                        if ((qualifier == "472" || qualifier == "150") && line != null) line.ServiceDate = Date(Get(s, 2));
                        break;
                    case "CAS":
                        if (line != null) line.CAS = Join(line.CAS, Adjustments(s));
                        else if (claim != null) claim.CAS = Join(claim.CAS, Adjustments(s));
                        break;
                    case "LQ":
                        if (line != null && Get(s, 1) == "HE") line.Remarks = Join(line.Remarks, Get(s, 2));
                        break;
                    case "REF":
                        if (line != null && Get(s, 1) == "6R") line.LineControl = Get(s, 2);
                        break;
                    case "PLB":
                    case "SE":
                        claim = null;
                        line = null;
                        break;
                }
            }
            foreach (var c in Claims)
            {
                c.Provider = c.Provider ?? PayeeId;
                c.ServiceDate = c.ServiceDate ?? c.Lines.Select(l => l.ServiceDate).FirstOrDefault(d => d != null);
                c.Lines.ForEach(l => l.ServiceDate = l.ServiceDate ?? c.ServiceDate);
            }
            return true;
        }
    }
}
