// Stand-in for the outside X12N library, written for this project: a parser of the
// ANSI X12 005010 271 eligibility, coverage or benefit information response.
using System;
using System.Collections.Generic;
using System.Linq;
using static X12N.X12Segments;

namespace X12N
{
    public class X12Parser271
    {
        public class EBRecord
        {
            internal string Code;
            public string PlanDescription;
            public DateTime? StartDate, EndDate;
            public bool IsActive { get { return Code == "1"; } }
            public bool IsInactive { get { return Code == "6"; } }
        }

        // A lock-in is an EB with EB01 "L" and its loop 2120C entity. Type is the EB05 text that the
        // payer fills with the lock-in kind (e.g. "SOURC - SOURCE"), else the entity's NM101 code.
        public class LockIn
        {
            public string Type, Name, Id, Phone;
            public DateTime? StartDate, EndDate;
        }

        public class Client
        {
            public string LastName, FirstName, MiddleName, Medicaid;
            public string Address, City, State, Zip, CountyCode, Sex, Codes;
            public DateTime? Birthday, Date, PlanDate, UpdateDate, StartDate, EndDate;
            public List<EBRecord> EBRecords = new List<EBRecord>();
            public List<LockIn> LockIns = new List<LockIn>();
        }

        readonly string text;

        public List<Client> Clients = new List<Client>();

        public X12Parser271(string text)
        {
            this.text = text;
        }

        public bool Parse()
        {
            var x12 = Read(text, "271");
            if (x12 == null)
                return false;
            Clients.Clear();
            DateTime? date = null;
            bool subscriber = false, entity = false;
            Client client = null;
            EBRecord eb = null;
            LockIn lockIn = null;
            foreach (var s in x12.Segments)
            {
                switch (s[0])
                {
                    case "BHT":
                        date = Date(Get(s, 4));
                        break;
                    case "HL":
                        subscriber = Get(s, 3) == "22";
                        client = null;
                        eb = null;
                        lockIn = null;
                        break;
                    case "NM1":
                        if (entity && lockIn != null)
                        {
                            lockIn.Name = Get(s, 2) == "1" && Get(s, 4).Length > 0 ? Get(s, 3) + ", " + Get(s, 4) : Get(s, 3);
                            lockIn.Id = Get(s, 9);
                            if (string.IsNullOrEmpty(lockIn.Type)) lockIn.Type = Get(s, 1);
                        }
                        else if (subscriber && Get(s, 1) == "IL")
                        {
                            client = new Client { LastName = Get(s, 3), FirstName = Get(s, 4), MiddleName = Get(s, 5), Medicaid = Get(s, 9), Date = date };
                            Clients.Add(client);
                        }
                        break;
                    case "N3":
                        if (client != null && eb == null)
                            client.Address = Get(s, 2).Length > 0 ? Get(s, 1) + " " + Get(s, 2) : Get(s, 1);
                        break;
                    case "N4":
                        if (client == null || eb != null) break;
                        client.City = Get(s, 1);
                        client.State = Get(s, 2);
                        client.Zip = Get(s, 3);
                        if (Get(s, 5) == "CY") client.CountyCode = Get(s, 6);
                        break;
                    case "DMG":
                        if (client == null) break;
                        client.Birthday = Date(Get(s, 2));
                        client.Sex = Get(s, 3);
                        break;
                    case "DTP":
                        if (client == null) break;
                        var qualifier = Get(s, 1);
                        var range = Range(Get(s, 2), Get(s, 3));
                        if (eb == null)
                        {
                            // Client StartDate/EndDate: DTP*356/357 when given, else the ends of the DTP*291 plan range.
                            if (qualifier == "291")
                            {
                                client.PlanDate = range.Item1;
                                client.StartDate = client.StartDate ?? range.Item1;
                                client.EndDate = client.EndDate ?? range.Item2;
                            }
                            if (qualifier == "307" || (qualifier == "304" && client.UpdateDate == null)) client.UpdateDate = range.Item1;
                            if (qualifier == "356") client.StartDate = range.Item1;
                            if (qualifier == "357") client.EndDate = range.Item1;
                            break;
                        }
                        var start = qualifier == "357" ? null : range.Item1;
                        var end = qualifier == "357" ? range.Item1 : range.Item2;
                        eb.StartDate = start ?? eb.StartDate;
                        eb.EndDate = end ?? eb.EndDate;
                        if (lockIn != null)
                        {
                            lockIn.StartDate = eb.StartDate;
                            lockIn.EndDate = eb.EndDate;
                        }
                        break;
                    case "EB":
                        if (client == null) break;
                        eb = new EBRecord { Code = Get(s, 1), PlanDescription = Get(s, 5) };
                        client.EBRecords.Add(eb);
                        lockIn = eb.Code == "L" ? new LockIn { Type = eb.PlanDescription } : null;
                        if (lockIn != null) client.LockIns.Add(lockIn);
                        break;
                    case "LS":
                        entity = true;
                        break;
                    case "LE":
                        entity = false;
                        break;
                    case "PER":
                        if (!entity || lockIn == null) break;
                        for (int i = 3; i + 1 < s.Length; i += 2)
                            if (s[i] == "TE") lockIn.Phone = lockIn.Phone ?? s[i + 1];
                        break;
                }
            }
            foreach (var c in Clients)
                c.Codes = string.Join(",", c.EBRecords.Where(e => e.IsActive && e.PlanDescription.Length > 0).Select(e => e.PlanDescription).Distinct());
            return true;
        }
    }
}
