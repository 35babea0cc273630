/*
 * Checks that the 835 and 271 parsers turn the sample files in the test output's Data folder into
 * payment, claim, line, client, eligibility and lock-in values. Each test builds a parser from a
 * file's full text, calls Parse, which returns whether the text was accepted, and then compares
 * the filled properties with fixed expected values. The last test shows that Parse returns false,
 * leaving Claims empty, for text of the other transaction type or with no interchange.
 */
using System;
using System.IO;
using System.Linq;
using X12N;
using Xunit;

public class X12ParserTests
{
    /// <summary>
    /// Reads the whole file as one string, which is what both parser constructors take.
    /// </summary>
    static string Sample(string name)
    {
        return File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", name));
    }

    [Fact]
    public void Parser835ReadsPaymentClaimsAndLines()
    {
        var parser = new X12Parser835(Sample("sample.835"));
        Assert.True(parser.Parse());
        Assert.Equal(new DateTime(2015, 9, 16), parser.PaymentDate);
        Assert.Equal(120.50f, parser.TotalPaid);
        Assert.Equal("TRACE0042", parser.TraceNumber);
        Assert.Equal("STATE MEDICAID PLAN", parser.PayerName);
        Assert.Equal("1234567893", parser.PayeeId);
        Assert.Equal(2, parser.Claims.Count);

        var claim = parser.Claims[0];
        // The claim's CAS is empty while its lines carry their own CAS texts, and Remarks joins
        // several codes with commas.
        Assert.Equal(new[] { "CLM001", "1", "ICN0001", "AB12345C", "DOE", "JANE", "1987654321", "MA01,N20", "" },
            new[] { claim.ControlNumber, claim.Status, claim.ICN, claim.Medicaid, claim.LastName, claim.FirstName, claim.Provider, claim.Remarks, claim.CAS });
        Assert.Equal(200f, claim.Charged);
        Assert.Equal(120.50f, claim.Paid);
        Assert.Equal(new DateTime(2015, 8, 1), claim.ServiceDate);
        Assert.Equal(2, claim.Lines.Count);

        // This line's current procedure modifier and units differ from the original ones, U1
        // against U2 and 8 units against 10.
        var adjusted = claim.Lines[0];
        Assert.Equal(new[] { "T1019", "U1", "T1019", "U2", "CO-45 19.50", "N130,M80", "LINE0001" },
            new[] { adjusted.ProcedureCode, adjusted.Modifier, adjusted.OriginalProcedureCode, adjusted.OriginalModifier, adjusted.CAS, adjusted.Remarks, adjusted.LineControl });
        Assert.Equal(120f, adjusted.Charged);
        Assert.Equal(100.50f, adjusted.Paid);
        Assert.Equal(8, adjusted.Units);
        Assert.Equal(10, adjusted.OriginalUnits);

        var plain = claim.Lines[1];
        // For an unadjusted line the original code and modifier equal the current ones, and
        // several CAS entries are joined by commas, each as group-reason amount.
        Assert.Equal(new[] { "S5125", "", "S5125", "", "PR-1 50.00,PR-2 10.00" },
            new[] { plain.ProcedureCode, plain.Modifier, plain.OriginalProcedureCode, plain.OriginalModifier, plain.CAS });
        Assert.Equal(1, plain.Units);
        Assert.Equal(1, plain.OriginalUnits);
        Assert.Equal(new DateTime(2015, 8, 2), plain.ServiceDate);
    }

    [Fact]
    public void Parser835FallsBackToPayeeAndLineDate()
    {
        var parser = new X12Parser835(Sample("sample.835"));
        parser.Parse();
        var denied = parser.Claims[1];
        Assert.Equal("4", denied.Status);
        Assert.Equal("CO-29 50.00", denied.CAS);
        // The denied claim's provider equals the PayeeId checked in
        // Parser835ReadsPaymentClaimsAndLines.
        Assert.Equal("1234567893", denied.Provider);
        Assert.Equal(new DateTime(2015, 8, 3), denied.ServiceDate);
        Assert.Equal(2, denied.Lines.Single().Units);
    }

    [Fact]
    public void Parser271ReadsClientsEligibilityAndLockIns()
    {
        var parser = new X12Parser271(Sample("sample.271"));
        Assert.True(parser.Parse());
        Assert.Equal(2, parser.Clients.Count);

        var jane = parser.Clients[0];
        Assert.Equal(new[] { "DOE", "JANE", "Q", "AB12345C", "12 ELM ST APT 4", "SPRINGFIELD", "IL", "627010001", "083", "F", "MEDICAID FULL" },
            new[] { jane.LastName, jane.FirstName, jane.MiddleName, jane.Medicaid, jane.Address, jane.City, jane.State, jane.Zip, jane.CountyCode, jane.Sex, jane.Codes });
        Assert.Equal(new DateTime(1950, 3, 15), jane.Birthday);
        Assert.Equal(new DateTime(2015, 9, 1), jane.Date);
        Assert.Equal(new DateTime(2015, 1, 1), jane.PlanDate);
        Assert.Equal(new DateTime(2015, 8, 25), jane.UpdateDate);
        Assert.Equal(new DateTime(2015, 1, 1), jane.StartDate);
        Assert.Equal(new DateTime(2015, 12, 31), jane.EndDate);
        Assert.Equal(2, jane.EBRecords.Count);
        Assert.True(jane.EBRecords[0].IsActive);
        Assert.Equal(new DateTime(2015, 12, 31), jane.EBRecords[0].EndDate);

        var lockIn = jane.LockIns.Single();
        Assert.Equal(new[] { "SOURC - SOURCE", "BROWN, ALAN", "1555555555", "5555551234" },
            new[] { lockIn.Type, lockIn.Name, lockIn.Id, lockIn.Phone });
        Assert.Equal(new DateTime(2015, 2, 1), lockIn.StartDate);
        Assert.Equal(new DateTime(2015, 9, 30), lockIn.EndDate);

        var richard = parser.Clients[1];
        // Codes comes back empty while CountyCode comes back null, so callers must handle both.
        Assert.Equal("", richard.Codes);
        Assert.Null(richard.CountyCode);
        Assert.Equal(new DateTime(2015, 3, 1), richard.StartDate);
        Assert.Empty(richard.LockIns);
        var inactive = richard.EBRecords.Single();
        Assert.True(inactive.IsInactive);
        // An inactive record can have an end date but no start date.
        Assert.Null(inactive.StartDate);
        Assert.Equal(new DateTime(2015, 6, 30), inactive.EndDate);
    }

    [Fact]
    public void ParseRejectsOtherTransactions()
    {
        // A 271 file given to the 835 parser is rejected and leaves no claims behind.
        var parser = new X12Parser835(Sample("sample.271"));
        Assert.False(parser.Parse());
        Assert.Empty(parser.Claims);
        Assert.False(new X12Parser835("no interchange here").Parse());
        Assert.False(new X12Parser271(Sample("sample.835")).Parse());
    }
}
