/*
 * Builds a per-group summary of the loaded service lines and saves it as a timestamped CSV, and
 * clears cached billing data on menu commands. The summary groups AllLines values by Medicaid,
 * procedure and provider and writes one row per group with counts, totals, authorization, lock-in
 * and error details. Each reset handler clears one cache, and the reset-all handler runs the other
 * resets except the remittance-errors one.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Billing {
	public partial class BillingManagerForm {
		/// <summary>
		/// Row values are positional and must line up with the headers array below: both have 19
		/// entries, so adding a value needs a header at the same index.
		/// </summary>
		private void servicesSummaryToolStripMenuItem_Click(object sender, EventArgs e) {
			var groups = AllLines.Values.GroupBy(service => new { service.Medicaid, service.Proc, service.ProviderId });
			var rows = new List<List<string>>();
			foreach (var service in groups) {
				var Name = service.First().FullName;
				var Number = service.Count();
				// The lock-in is looked up at a fixed date for the group's Medicaid, and its
				// target is matched against provider id, group id or TIN.
				var lockIn = MedicaidEligibility.LockIn.FindLockIn(new DateTime(2015, 09, 01), service.Key.Medicaid, "SOURC - SOURCE");
				var lastLockInProvider = lockIn == null ? null
					: KDC.RemoteServer.Provider.All.FirstOrDefault(x => x.ProviderId == lockIn.To || x.GroupId == lockIn.To || x.TINNumber == lockIn.To);
				// Only billed lines with a positive PAId contribute authorizations. Distinct drops
				// repeated Pa values shared by several lines.
				var paProviders = service.Where(x => x.Bill && x.Pa != null && x.Pa.PAId > 0).Select(x => x.Pa).Distinct().ToList();
				// Only billed lines count toward the date range column, which stays empty when a
				// group has no billed line.
				var services = service.Where(s => s.Bill).ToList();
				// Totals cover every line in the group, billed or not; for example, units 2, 3 and
				// 4 give 9.
				var TotalUnits = service.Sum(x => x.Units);
				var toBill = service.Sum(x => x.ToBill);
				var paid = service.Sum(x => x.Paid);
				var Aids = service.Select(x => x.MedicaidType).Distinct().ToList();
				var programs = service.Where(x => x.Bill).Select(x => x.Medicaid).Distinct().ToList();
				var list = new List<string>();
				list.Add(Convert.ToString(rows.Count + 1));
				list.Add(Name);
				list.Add(service.Key.Medicaid);
				list.Add(service.Key.ProviderId);
				list.Add(service.Key.Proc.ToString());
				list.Add(string.Join(",", programs));
				list.Add(Number.ToString());
				list.Add(TotalUnits.ToString());
				// Rounds to two places without padding, so 12.3 prints as $12.3.
				list.Add("$" + Math.Round(toBill, 2));
				list.Add("$" + Math.Round(paid, 2));
				list.Add(string.Join(" | ", Aids.Select(x => MedicaidProvider.ToMedicaidTypeString(x))));
				list.Add(lastLockInProvider == null ? string.Empty : lastLockInProvider.Name);
				list.Add(string.Join(" | ", paProviders.Select(x => x.MedicaidNumber + " " + x.DatesString)));
				list.Add(string.Join(" | ", paProviders.Select(x => (x.HCPCS ?? "").Replace("\n", ""))));
				list.Add(string.Join(" | ", paProviders.Select(x => x.PrimaryProvider.Name)));
				list.Add(!services.Any() ? string.Empty : DTime.IntervalTextEx(services.Min(x => x.Date), services.Max(x => x.Date)));
				// A group from GroupBy always holds at least one line, so the ICD10 and error
				// columns come from its first line alone.
				var ServiceEventForFutureCode = service.Any() ? service.First() : null;
				list.Add(ServiceEventForFutureCode == null ? "" : (ServiceEventForFutureCode.ICDText ?? "").Replace("\n", ""));
				list.Add(ServiceEventForFutureCode == null ? "" : string.Join(" | ", ServiceEventForFutureCode.LastError ?? new List<string>()));
				// The same errors again, with newlines removed so each stays on one CSV line.
				list.Add(ServiceEventForFutureCode == null ? "" : string.Join(" | ", (ServiceEventForFutureCode.LastError ?? new List<string>()).Select(x => x.Replace("\n", ""))));
				rows.Add(list);
			}
			var headers = new string[] { "", "Name", "Medicaid", "ProviderId", "ProcedureCode", "Modifier", "Count", "Units", "To Bill", "Paid", "Programs",
				"Last Lock-In Provider", "PA Number/Date", "PA Codes", "PA Provider Name", "No PA", "ICD10", "Error Codes", "Error Description"};
			var csv = Common.CsvExport.Generate(rows, ",", headers);
			// The timestamp runs to the second, so two exports started in the same second get the
			// same name.
			Common.CsvExport.Save("Summary " + DateTime.Now.ToString("MMddyyyyHHmmss"), csv, true, "c:\\kdcdata\\tmp");
		}

		private void resetRemittanceCacheToolStripMenuItem_Click(object sender, EventArgs e) {
			RACache.Reset();
		}

		private void resetLastWeekClaimsToolStripMenuItem_Click(object sender, EventArgs e) {
			RACache.ResetRecent();
		}

		private void resetServicesToolStripMenuItem_Click(object sender, EventArgs e) {
			ServiceCache.Reset();
		}

		/// <summary>
		/// Each call clears one store in turn; raCodes is left as is, so use the Remittance Errors
		/// item to clear it.
		/// </summary>
		private void resetAllToolStripMenuItem_Click(object sender, EventArgs e) {
			RACache.Reset();
			RACache.ResetRecent();
			ServiceCache.Reset();
			Claiming.PAProvider.Reset();
			eSheet.ResetRates();
			MedicaidEligibility.LockIn.Reset();
			MedicaidEligibility.Reset();
		}

		private void resetRemittanceErrorsToolStripMenuItem_Click(object sender, EventArgs e) {
			// Setting raCodes to null clears the remittance error codes it holds.
			raCodes = null;
		}

		private void resetPAListToolStripMenuItem_Click(object sender, EventArgs e) {
			Claiming.PAProvider.Reset();
		}

		private void resetRatesToolStripMenuItem_Click(object sender, EventArgs e) {
			eSheet.ResetRates();
		}

		private void resetLockInsToolStripMenuItem_Click(object sender, EventArgs e) {
			MedicaidEligibility.LockIn.Reset();
		}

		private void resetEligibilityToolStripMenuItem_Click(object sender, EventArgs e) {
			MedicaidEligibility.Reset();
		}
	}
}
