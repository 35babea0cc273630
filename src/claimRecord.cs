/*
 * Gets a new claim ID by running DBCreate on a fresh record in a transaction, returning its Id
 * after commit or 0 after rollback.
 */
using System.Data;

using CMN = Common.Common;
using Common;

public class ClaimRecord : CMN.DBItem<ClaimRecord> {
	private static void init() {
		// Set only when unset, so an existing table name is kept.
		if (tbl_ == null) tbl_ = "billing.claim_counter";
	}

	// Create a new sequentual ID for each claim
	public static uint Create() { string err = ""; return Create(ref err); }
	public static uint Create(ref string err) {
		init();

		ClaimRecord claimRec = new ClaimRecord();
		IDbConnection cnt = CMN.Adapt.Open;
		IDbTransaction trns = CMN.DB.BeginTransaction(cnt);
		bool success = claimRec.DBCreate(cnt, trns, ref err);
		if (success) {
			trns.Commit();
			return claimRec.Id;
		}
		else {
			trns.Rollback();
			return 0;
		}
	}
}
