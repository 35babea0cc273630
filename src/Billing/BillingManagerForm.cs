/*
 * Event handlers for the billing form. One handler groups service lines into an Excel summary, and
 * another marks ICD10 codes as non-billable. Others set grid check marks and filters. The
 * remaining handlers import remittance advice from PDF or X12 835 files, import X12 271
 * eligibility with its lock-ins, clear tasks and open a date-range report. The handlers share the
 * form's AllLines and CheckedLines collections, the gvServices grid, the openFile dialog and the
 * database connections.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using sql;
using Common;

using RemoteServer = TELBELIA.RemoteServer;
using TELBELIA.RemoteServer;


using X12N;

using iTextSharp.text.pdf;
using iTextSharp.text.pdf.parser;

 
using Excel = Microsoft.Office.Interop.Excel;

namespace Billing
{
    public partial class BillingManagerForm : Form
    {
        /// <summary>
        /// Groups every line in AllLines by Medicaid id, procedure and provider id, and turns each
        /// group into one row of 17 text cells. It then writes all rows below a bold header in a
        /// new, visible Excel workbook. For example, three lines with the same member, procedure
        /// and provider give one row whose Count is 3, and whose Units, To Bill and Paid are the
        /// sums over those three lines.
        /// </summary>
        private void button40_Click(object sender, EventArgs e)
        {
            // Each inner list is one output row, in the same order as the 17 header columns
            // written below.
            var list = new List<List<string>>();
            foreach (var service in AllLines.Values.GroupBy(s => new
            {
                s.Medicaid,
                s.Proc,
                s.ProviderId
            }))
            {
                var name = service.First().FullName;
                var count = service.Count();
                // A null lock-in leaves lockInProvider null, and the lock-in column is then
                // written as an empty string.
                var lockIn = MedicaidEligibility.LockIn.FindLockIn(new DateTime(2015, 9, 1), service.Key.Medicaid, "SOURC - SOURCE");
                // Links the lock-in to a provider by comparing the lock-in's ReferenceID with each
                // provider's National value; the first match wins.
                var lockInProvider = lockIn == null ? null : RemoteServer.Provider.All.FirstOrDefault(p=>p.National == lockIn.ReferenceID);
                // Only lines that carry a Pa contribute to the PA columns; Distinct drops repeated
                // providers and repeated PAs.
                var paProviders = service.Where(s => s.Pa != null).Select(s => s.Pa.Provider).Distinct().ToList();
                var pas = service.Where(s => s.Pa != null).Select(s => s.Pa).Distinct().ToList();
                var totalUnits = service.Sum(s => s.Units);
                var toBill = service.Sum(s => s.ToBill);
                var paid = service.Sum(s => s.Paid);
                var programs = service.Select(s => s.Program).Distinct().ToList();
                // Takes only the first ICD10 code of each line flagged IsICD10, so later codes on
                // the same line do not appear in the row.
                var icd10s = service.Where(s => s.IsICD10).Select(s => s.ICD10.First()).Distinct().ToList(); 

                var r = new List<string>();
                // The row number is the list's count before this row is added, so numbering starts
                // at 1.
                r.Add(Convert.ToString(list.Count+1));
                r.Add(name);
                r.Add(service.Key.Medicaid);
                r.Add(service.Key.ProviderId);
                r.Add(service.Key.Proc.ToString());
                r.Add(String.Join(",",icd10s));
                r.Add(count.ToString());
                r.Add(totalUnits.ToString());
                // Amounts are rounded to two decimal places with Math.Round's default to-even rule
                // at midpoints, then prefixed with a dollar sign.
                r.Add("$"+ Math.Round(toBill,2));
                r.Add("$"+ Math.Round(paid,2));
                r.Add(string.Join(" | ",programs.Select(p=>p.Name)));
                r.Add( lockInProvider == null ? String.Empty : lockInProvider.Name );
                r.Add(string.Join(" | ", paProviders.Select(p => p.Provider)));
                r.Add(string.Join(" | ", paProviders.Select(p=>p.FullName)));
                r.Add(string.Join(" | ", paProviders.Select(p=>p.Phone)));
                // With no PA the cell is empty. Otherwise it spans from the earliest DateFrom to
                // the latest DateTo across the group's PAs, which requires both values to be
                // present.
                r.Add(!pas.Any() ? string.Empty : DTime.IntervalTextEx(pas.Min(p => p.DateFrom).Value, pas.Max(p=>p.DateTo).Value));
                // Line breaks are removed from the first line's ICD text so it fits on one line in
                // the cell.
                r.Add( service.First().ICDText.Replace("\n",""));
                list.Add(r);
            }
            

            Excel.Application xlAppToExport = null;
            Excel.Workbook xlWorkBookToExport = null;
            Excel.Worksheet xlWorkSheetToExport = null;

            xlAppToExport = new Excel.Application();
            xlAppToExport.Visible = true;
            xlWorkBookToExport = xlAppToExport.Workbooks.Add();
            xlWorkSheetToExport = (Excel.Worksheet)xlWorkBookToExport.ActiveSheet;
            
            // Column Q is the 17th column, matching the 17 headers and the 17 cells each row
            // holds.
            string lastHeaderCell = "Q1"; 
            xlWorkSheetToExport.get_Range("A1", lastHeaderCell).Font.Bold = true;
            // Setting the text format "@" on the whole of columns A to Q stops Excel from reading
            // ids and codes as numbers, which would drop leading zeros.
            xlWorkSheetToExport.get_Range("A1", lastHeaderCell).EntireColumn.NumberFormat = "@";
            xlWorkSheetToExport.Cells[1, 1] = "";
            xlWorkSheetToExport.Cells[1, 2] = "Name";
            xlWorkSheetToExport.Cells[1, 3] = "Medicaid";
            xlWorkSheetToExport.Cells[1, 4] = "ProviderId";
            xlWorkSheetToExport.Cells[1, 5] = "ProcedureCode";
            xlWorkSheetToExport.Cells[1, 6] = "ICD10";
            xlWorkSheetToExport.Cells[1, 7] = "Count";
            xlWorkSheetToExport.Cells[1, 8] = "Units";
            xlWorkSheetToExport.Cells[1, 9] = "To Bill";
            xlWorkSheetToExport.Cells[1, 10] = "Paid";
            xlWorkSheetToExport.Cells[1, 11] = "Programs";
            xlWorkSheetToExport.Cells[1, 12] = "Last Lock-In Provider";
            xlWorkSheetToExport.Cells[1, 13] = "PA Reference";
            xlWorkSheetToExport.Cells[1, 14] = "PA Member Name";
            xlWorkSheetToExport.Cells[1, 15] = "PA Phone";
            xlWorkSheetToExport.Cells[1, 16] = "PA Dates";
            xlWorkSheetToExport.Cells[1, 17] = "ICD10 Text";
            for (int i = 0; i < list.Count; i++)
            {
                for (int j = 0; j < list[i].Count; j++)
                {
                    // Excel cells are 1-based, and data starts on row 2 under the header. Each
                    // value is padded with a space on both sides.
                    xlWorkSheetToExport.Cells[i + 2, j + 1] = " " + list[i][j] + " ";
                }
            }
            // Column widths are fitted after all data is written, so they follow the longest
            // values.
            xlWorkSheetToExport.get_Range("A1", lastHeaderCell).EntireColumn.AutoFit();
        }
        /// <summary>
        /// Collects the distinct first ICD10 code of each checked ICD10 line and registers them as
        /// non-billable. On failure the error is shown. On success every line with ICD10 data is
        /// refilled so it reflects the change. Nothing happens when no checked line has ICD10
        /// codes.
        /// </summary>
        private void button41_Click(object sender, EventArgs e)
        {
            var icd10s = CheckedLines.Where(s => s.IsICD10).Select(s => s.ICD10.First()).Distinct().ToList();
            if (icd10s.Any())
            {
            string error = string.Empty;
                 
                if (!ICD10.AddNonBillable(CMN.Adapt.Open, icd10s, ref error))
                
                     MessageBox.Show(error);
                else
                    foreach (var s in AllLines.Where(c => c.Value.ICD10 != null)) 
                        FillLine(s.Key);
            }
        }
        private void button42_Click(object sender, EventArgs e)
        {
            txtErrors.Text = "";
        }
        /// <summary>
        /// Fills the Medicaid filter with the distinct Medicaid ids of the checked lines, separated
        /// by commas.
        /// </summary>
        private void btnCopyMedicaids_Click(object sender, EventArgs e)
        {
            teMedicaidFilter.Text = string.Join(",", CheckedLines.Select(s => s.Medicaid).Distinct().ToList());
        }
        /// <summary>
        /// Sets the check column of the selected row and of every row below it to the checkbox's
        /// state. With row 3 selected, rows 3 to the end change. Nothing changes when no cell is
        /// selected.
        /// </summary>
        private void chkSelectDown_CheckedChanged(object sender, EventArgs e)
        {
            var selectedCell = gvServices.SelectedCells.Count > 0 ? gvServices.SelectedCells[0] : null;
             if (selectedCell != null)
            foreach (DataGridViewRow row in gvServices.Rows)
                if (row.Index >= selectedCell.RowIndex)
                row.Cells[cCheck.Index].Value = chkSelectDown.Checked;
        }
        /// <summary>
        /// Mirror of the select-down handler: rows from the first one up to the selected row take
        /// this checkbox's state.
        /// </summary>
        private void chkSelectUp_CheckedChanged(object sender, EventArgs e)
        {
            var selectedCell = gvServices.SelectedCells.Count > 0 ? gvServices.SelectedCells[0] : null;
            if (selectedCell != null)
                foreach (DataGridViewRow row in gvServices.Rows)
                    if (row.Index <= selectedCell.RowIndex)
                        row.Cells[cCheck.Index].Value = chkSelectUp.Checked;
        }
        private void remittanceAdvicePDFToolStripMenuItem_Click(object sender, EventArgs e)
        {
            openFile.InitialDirectory = @"c:\kdcdata\rapdf";
            openFile.RestoreDirectory = true;
            openFile.Multiselect = true;

            if (openFile.ShowDialog() == DialogResult.OK)
            {
                if (openFile.FileNames.Length > 0)
                {
                    // index counts only PDF files, while the total shown counts every selected
                    // file. Picking one text file and one PDF therefore shows "1 file from 2".
                    int index = 1;
                    foreach (string fileName in openFile.FileNames)
                    {
                        // The extension check ignores case, so a file ending in ".PDF" is read too.
                        if (!fileName.EndsWith(".pdf", StringComparison.OrdinalIgnoreCase))
                            continue;
                        // Holds the extracted text of one PDF, one entry per page in page order,
                        // as the remittance parser expects.
                        var lines = new List<string>(); 

                        var prg = new ProgressForm();
                        prg.SetTitle("Processing pdf Files");
                        prg.Show();
                        prg.SetText(String.Format("Processing: {0} file from {1}", index, openFile.FileNames.Length)); 
                        index++;
 
                        PdfReader reader = new PdfReader(fileName);
                        int start = 1;
                        int end = reader.NumberOfPages;
                        // Pages are numbered from 1 in iTextSharp, so the loop runs from 1 to
                        // NumberOfPages inclusive.
                        for (int page = start; page <= end; page++)
                        {
                             
                            string text = PdfTextExtractor.GetTextFromPage(reader, page);
                            lines.Add(text);
                        }
                        // The reader is closed before parsing, because the parser works only on
                        // the extracted strings.
                        reader.Close();

                        prg.Stop();


                        var parser = new RemittancePdfParser(lines);
                        parser.Parse();
                        // Reading IssueDate.Value requires that the parser found an issue date in
                        // the text.
                        SaveRemittance(parser.Claims, parser.IssueDate.Value , fileName);
                        SaveErrors(parser.Errors);
                        // The remittance cache is reset after each file is saved, so later reads
                        // see the new data.
                        RACache.Reset();
                    }
                }

            }
        }

        /// <summary>
        /// PreParseFiles("835") returns file texts keyed by file. Each text is parsed as an 835
        /// remittance and saved with its key.
        /// </summary>
        private void remittanceAdviceX12ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var fileTexts = PreParseFiles("835");
            if (fileTexts.Any())
            {
                foreach (var file in fileTexts)
                {
                    var parser= new X12N.X12Parser835(file.Value);
                    parser.Parse();
                    SaveRemittance(parser, file.Key);                    
                }
            }
        }

        /// <summary>
        /// Parses each 271 file and maps every client to a MedicaidEligibility record. Each of the
        /// client's lock-ins becomes a separate lock-in record. A trace of each client is printed
        /// to the debug output, and both lists are then saved to the database.
        /// </summary>
        private void eligibilityX12271ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var fileTexts = PreParseFiles("271");
            if (fileTexts.Any())
            {
                foreach (var file in fileTexts)
                {
                    var parser = new X12N.X12Parser271(file.Value);
                    parser.Parse();

                    System.Diagnostics.Debug.Print("-------------\n" + file.Key + "\n----------------\n");

                    var eligibilities = new List<MedicaidEligibility>();
                    var lockins = new List<MedicaidEligibility.LockIn>();
                    foreach (var client in parser.Clients)
                    {
                        // Only the first lock-in fills the provider fields of the eligibility
                        // record; with none, those fields are empty strings.
                        var lockin = client. LockIns.FirstOrDefault();
                        var eligibility = new MedicaidEligibility();

                        eligibility.set("address1", client.Address);
                        eligibility.set("address2", client.CountyCode);

                        eligibility.set("lastname", client.LastName);
                        eligibility.set("firstname", client.FirstName);
                        eligibility.set("middle", client.MiddleName);
                        eligibility.set("city", client.City);
                        eligibility.set("state", client.State);
                        // A ZIP longer than five characters is split after its fifth into the 5+4
                        // form, e.g. "123456789" becomes "12345-6789"; a shorter one is kept.
                        eligibility.set("zip", client.Zip.Length > 5 ? client.Zip.Substring(0, 5) + "-" + client.Zip.Substring(5) : client.Zip);

                        eligibility.set("dob", new DTime(client.Birthday));
                        eligibility.set("member", client.Medicaid);
                        eligibility.set("provider_name", lockin == null ? "" : lockin.Name);
                        eligibility.set("provider_type", lockin == null ? "" : lockin.Type);
                        eligibility.set("codes", client.Codes);
                        eligibility.set("provider", lockin == null ? "" : lockin.Id);
                        eligibility.set("date", client.Date);
                         

                        eligibilities.Add(eligibility);

                        System.Diagnostics.Debug.Print("{0}: {1}, {2} {3}, DOB: {4}, Sex: {5}", client.Medicaid, client.LastName, client.FirstName, client.MiddleName, DTime.ToMMddyyyy(client.Birthday, "/"),client.Sex);
                        System.Diagnostics.Debug.Print("{0}, {1}, {2}, {3} {4}", client.Address, client.City, client.State, client.Zip, client.CountyCode);
                        System.Diagnostics.Debug.Print("Plan: {0}, Update: {1}, Start:{2}, End: {3}", DTime.ToMMddyyyy(client.PlanDate, "/"), DTime.ToMMddyyyy(client.UpdateDate, "/"), DTime.ToMMddyyyy(client.StartDate, "/"), DTime.ToMMddyyyy(client.EndDate, "/"));
                        // The first active eligibility record of the client, if any, is printed
                        // with its start and end dates.
                        var active = client.EBRecords.FirstOrDefault(eb=>eb.IsActive);
                        var inactive = client.EBRecords.FirstOrDefault(eb => eb.IsInactive);
                        if (active != null)
                            System.Diagnostics.Debug.Print("Eligibility: {0} {1}", "Active", DTime.ToMMddyyyy(active.StartDate, "/")+"-"+ DTime.ToMMddyyyy(active.EndDate, "/"));

                        if (client.LockIns.Any())
                        { 
                            lockins.AddRange(client.LockIns.Select(l=>MedicaidEligibility.LockIn.From(client, l)));
                            client.LockIns.ForEach(l => System.Diagnostics.Debug.Print("LockIn: {1} {0}, {2}", l.Name, l.Id, l.Phone)); 
                        }
                    }
                    System.Diagnostics.Debug.Print("\n-------------\n-------------\n");
                    bool success = true;
                    var error = "";

                    // The progress range covers both lists, and each eligibility update or lock-in
                    // step advances it by one.
                    var count = eligibilities.Count + lockins.Count;
                    var current = 0;
                    var prg = new ProgressForm();
                    prg.SetTitle("Save Eligibility");
                    prg.Show();
                    prg.SetRange(0, count);

                    // Both caches are reloaded before the transaction, so FindLockIn below
                    // compares against the lock-ins currently stored.
                    MedicaidEligibility.Load(CMN.Adapt.Open);
                    MedicaidEligibility.LockIn.Load(CMN.Adapt.Open);
                    // All eligibility updates and lock-in saves share one transaction, which is
                    // committed only when every step succeeded, else rolled back and the error shown.
                    var trans = sql.database.BeginTransaction(CMN.Adapt.Open);
                    // The loop stops at the first failed update. success then stays false, which
                    // skips the lock-in loop and leads to a rollback.
                    foreach (var elig in eligibilities)
                    {
                        current++;
                        prg.SetProgress(current);
                        success = elig.Update(CMN.Adapt.Open, trans, ref error);
                        if (!success)
                            break;
                    }

                    if (success)
                        foreach (var lock_in in lockins)
                        {
                            current++;
                            prg.SetProgress(current);
                            var lock_in_stored = MedicaidEligibility.LockIn.FindLockIn(lock_in.EffectiveDate, lock_in.Medicaid, lock_in.LockInType);
                            // A stored lock-in with the same effective date is skipped when its
                            // type and reference match. Otherwise it is deleted and the new one is
                            // saved. A stored lock-in with a different effective date is kept, and
                            // the new one is added beside it.
                            if (lock_in_stored != null && lock_in_stored.EffectiveDate == lock_in.EffectiveDate)
                            {
                                if (lock_in_stored.LockInType == lock_in.LockInType && lock_in_stored.ReferenceID == lock_in.ReferenceID)
                                    continue;
                                success = lock_in_stored.DBDelete(conn, trans, ref error);
                                if (!success)
                                    break;
                                // The in-memory cache is changed only after the database call
                                // succeeds, so it stays in step with the rows written in this
                                // transaction.
                                MedicaidEligibility.LockIn.Delete(lock_in_stored);
                            }
                            if (!success)
                                break;
                            success = lock_in.DBSave(conn, trans, ref error);
                            if (!success)
                                break;

                            MedicaidEligibility.LockIn.Add(lock_in);
                        }
                    if (success)
                        trans.Commit();
                    else
                        trans.Rollback();
                    trans.Dispose();

                    prg.Stop();
                    // The error is reported with the file's key, and the loop goes on with the
                    // next file.
                    if (!success) Report(error, file.Key);
                }
            }
        }
          
        /// <summary>
        /// Deletes every row of billing__tasks through httpconn_ and shows the error text if that
        /// fails.
        /// </summary>
        private void removeAllTasksToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var error = "";
            bool resul = httpconn_.Execute("delete from billing__tasks", null, ref error);
            if (!resul) MessageBox.Show(error);
        }
        private void showPasswordsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            Engine.ShowAllMMISPasswords();
        }
        private void cobRobotsCount_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Opens the claim adjustment reason code list in the default browser.
        /// </summary>
        private void cASCodesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start("http://www.wpc-edi.com/reference/codelists/healthcare/claim-adjustment-reason-codes/");
        }
        /// <summary>
        /// Opens the remittance advice remark code list in the default browser.
        /// </summary>
        private void remarkCodesToolStripMenuItem_Click(object sender, EventArgs e)
        {
            System.Diagnostics.Process.Start("http://www.wpc-edi.com/reference/codelists/healthcare/remittance-advice-remark-codes/");
        }
        private void monthlyStatisticsToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }
        private void monthlyStatisticsReportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Uses only the date parts of both pickers. The member filter is null when the box is
            // exactly empty, and otherwise the trimmed text, so a box holding only spaces passes
            // an empty string. Two menu check states choose whether billable visits and visit
            // counts are shown.
            BillingReport report = new BillingReport(dtpFrom.Value.Date, dtpTo.Value.Date, conn, teMedicaid.Text == "" ? null : teMedicaid.Text.Trim(), showBillableVisitsToolStripMenuItem.Checked, showVisitsCountToolStripMenuItem.Checked);
            report.Preview();
        }
    }
}
