/*
 * Builds an X12 claim status (276) interchange from billing data. Create stores the submitter,
 * receiver, provider and tasks in fields and fills the interchange header. It then calls
 * CreateGroups, which builds one functional group. CreateGroups calls CreateTransactions, which
 * makes one transaction set per usable task, with each set's body coming from CreateEntry and the
 * shared hlcounter. The private methods read fields that only Create sets, so they depend on
 * Create running first.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace X12
{
	public class Document276
	{
		Billing.BillingSubmitter submitter_ = null;
		Billing.BillingReceiver receiver_ = null;
		Billing.BillingProvider provider_ = null;
		Billing.ServiceInfoLine[] tasks_ = null;

		int hlcounter = 0;
		/// <summary>
		/// Supplies the random control numbers used for both groups and transaction sets.
		/// </summary>
		Random rnd = new Random((int)DateTime.Now.Ticks);

		/// <summary>
		/// When true, CreateEntry drops each task's first diagnosis code before writing the HI
		/// segment.
		/// </summary>
		bool skipFirstDiagnose_ = false;

		/// <summary>
		/// The segments are added in output order: submitter, receiver, billing provider loop,
		/// subscriber loop, claim, diagnosis, rendering provider and a single service line numbered
		/// 1.
		/// </summary>
		private ISegment[] CreateEntry(Billing.Client patient, Billing.MedicaidEligibility eligibility, Billing.ServiceInfoLine task)
		{
			List<ISegment> seg = new List<ISegment>();

			seg.Add(SubmitterName.Create(false, submitter_.Name, "", "", submitter_.TradingPartnerID));
			seg.Add(ContactInfo.Create(submitter_.Contact, submitter_.Phone, submitter_.Fax, submitter_.EMail));

			seg.Add(ReceiverName.Create(receiver_.Name, receiver_.TradingPartnerID));

			// The HL counter restarts in each transaction set, so every set's billing HL is 1.
			seg.Add(new Segment<BillingHierarchial>(1, (++(hlcounter)).ToString()));
			seg.Add(PRV.Create("BI", "PXC", provider_.TaxonomyCode));
			seg.Add(BillingProvider.Create(provider_.Name, provider_.NPI));
			seg.Add(N3.Create<BillingProviderAddress>(provider_.Address1, provider_.Address2));
			seg.Add(N4.Create<BillingProviderCityStateZip>(provider_.City, provider_.State, provider_.Zip));
			seg.Add(REF.Create("EI", provider_.TaxID));
			seg.Add(ContactInfo.Create(provider_.Contact, provider_.Phone, provider_.Fax, provider_.EMail));

			// This is the second increment after the per-set reset, so the subscriber HL id is
			// always "2".
			seg.Add(new Segment<SubscriberHierarchial>(1, (++(hlcounter)).ToString()));
			seg.Add(SubscriberInformation.Create('P', true, "", "", "", "MC"));
			seg.Add(SubscriberName.Create(eligibility.LastName, eligibility.FirstName, eligibility.MiddleName, eligibility.Member));
			seg.Add(N3.Create<SubscriberAddress>(eligibility.Address1, ""));
			seg.Add(N4.Create<SubscriberCityStateZip>(eligibility.City, eligibility.State, eligibility.Zip));
			seg.Add(Demographics.Create(eligibility.Birthday.Date, patient.Gender));
			seg.Add(PayerName.Create(receiver_.Name, receiver_.TradingPartnerID));
			seg.Add(N4.Create<N4>(receiver_.City, receiver_.State, receiver_.Zip));

			seg.Add(REF.Create("G2", task.ServProvider));
			seg.Add(CLM.Create(eligibility.Member, task.ToBill, "99", CLM.Type.InitialTreatment, CLM.AcceptCode.Accepted));
			// Gets a fresh GUID on each call, so this reference differs even when the same task is
			// sent twice.
			seg.Add(REF.Create("D9", Guid.NewGuid().ToString()));
			seg.Add(CRC.Create("ZZ", "N", "NU", "", "", ""));

			// Works on a copy so the task's own Diagnosis list is never changed. For example,
			// ["A","B","C"] with skipping on becomes ["B","C"]. The Count check leaves an empty
			// list untouched.
			List<string> diagnos = new List<string>(task.Diagnosis);
			if (diagnos.Count > 0 && skipFirstDiagnose_) diagnos.RemoveAt(0);
			var tmp = diagnos.ToArray();

			seg.Add(HIDiagnosis.Create(HIDiagnosis.CodeType.ICD10, tmp));
			seg.Add(NM1.Create<NM1>("DN", false, task.MedProvider.Name, "", "", "", "", "XX", task.MedProvider.RefId));
			seg.Add(REF.Create("G2", task.ServProvider));
			seg.Add(AMT.Create("D", task.ToBill));
			seg.Add(LineNumber.Create(1));
			// The int cast drops any fractional part of TotalUnits, so 2.75 becomes 2.
			seg.Add(ProfessionalService.Create("HC", Billing.Procedure.All[task.Proc].Code, (int)task.TotalUnits, task.Modifier, task.ToBill, "99", null));
			seg.Add(DTP.Create("472", DTP.Format.CYMD, task.Date));
			seg.Add(NM1.Create<NM1>("82", false, provider_.Name, "", "", "", "", "XX", task.ServProvider));
			seg.Add(PRV.Create("PE", "PXC", provider_.TaxonomyCode));
			seg.Add(REF.Create("G2", task.ServProvider));

			return seg.ToArray();
		}

		private TransactionSet[] CreateTransactions()
		{
			List<TransactionSet> tset = new List<TransactionSet>();

			for (int i = 0; i < tasks_.Length; ++i)
			{
				var task = tasks_[i];

				var cust = task.Customer;
				var eligibility = cust == null ? null : Billing.MedicaidEligibility.Get(cust.Medicaid, task.Date);
				// Tasks with no customer, no eligibility on the task date or no birthday produce
				// no set at all.
				if (cust == null || eligibility == null) continue;
				if (eligibility.Birthday == null) continue;

				// The same cid goes into the header, BHT and trailer so they match. Next's upper
				// bound is exclusive, giving 1000 to 999999998.
				int cid = rnd.Next(1000, 999999999);
				TransactionSet set = new TransactionSet();
				set.Header.Set(1, "276", 2, cid, 3, "005010X222A1");

				set.Entry.Add(new Segment<BHT>(3, cid, 4, DateTime.Now, 5, DateTime.Now));
				// Must be reset before CreateEntry, or the HL ids would keep counting up across
				// sets.
				hlcounter = 0;
				set.Entry.AddRange(CreateEntry(cust, eligibility, task));

				// The segment count is taken after the entry is filled, so it includes all added
				// segments.
				set.Trailer.Set(1, set.Segments().Length, 2, cid);

				tset.Add(set);
			}	

			return tset.ToArray();
		}

		private FunctionalGroup[] CreateGroups()
		{
			List<FunctionalGroup> fgroups = new List<FunctionalGroup>();
			FunctionalGroup fgroup = new FunctionalGroup();
			fgroups.Add(fgroup);

			int gid = rnd.Next(1, 999999999);
			// The same gid is written to the trailer below so the two match.
			fgroup.Header.Set(1, "HC", 2, submitter_.TradingPartnerID, 3, receiver_.TradingPartnerID, 4, DateTime.Today, 5, DateTime.Now.TimeOfDay, 6, gid, 7, "X", 8, "005010X222A1");

			fgroup.Documents.AddRange(CreateTransactions());

			// Counts only the sets actually built, which excludes any skipped tasks.
			fgroup.Trailer.Set(1, fgroup.Documents.Count, 2, gid);

			return fgroups.ToArray();
		}

		public Envelop Create(long controlNumber, Billing.ServiceInfoLine[] tasks, Billing.BillingSubmitter submitter, Billing.BillingReceiver receiver, Billing.BillingProvider provider, bool skipFirstDiagnose = false)
		{
			// The fields persist between calls, so every call overwrites them.
			skipFirstDiagnose_ = skipFirstDiagnose;
			hlcounter = 0;

			submitter_ = submitter;
			receiver_ = receiver;
			provider_ = provider;
			tasks_ = tasks;

			Interchange envelop = new Interchange();

			envelop.Header.Set(6, submitter_.TradingPartnerID, 8, receiver_.TradingPartnerID, 9, DateTime.Today, 10, DateTime.Now.TimeOfDay, 11, "^", 12, "00501", 13, controlNumber, 14, "1", 15, "T", 16, ":");

			envelop.Groups.AddRange(CreateGroups());

			// The group count is always 1, because CreateGroups returns a single group.
			envelop.Trailer.Set(1, envelop.Groups.Count, 2, controlNumber);

			return envelop;
		}
	}
}
