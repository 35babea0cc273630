/*
 * Maps database rows to typed records: remittance claims, report claims, claiming tasks and
 * prior-authorization provider entries. Each property reads or writes one named column through the
 * DBItem base accessors. PAProvider also keeps a static cache of all its rows, grouped by member
 * id. Load fills that cache once from the table and Reset clears it so the next Load queries
 * again. Find and HasAny read only the cache, so Load must run first because the cache starts out
 * null.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using CMN;

[DBTable("billing.all_claims")]
public class RAClaim : DBItem<RAClaim>
{
	public string Provider
	{
		get { return getString( "provider" ); }
		set { set( "provider", value ); }
	}
	public string MemberID
	{
		get { return getString( "member" ); }
		set { set( "member", value ); }
	}
	public long ICN
	{
		// The column is read as an unsigned value and cast to long for callers.
		get { return ( long )getULong( "icn" ); }
		set { set( "icn", value ); }
	}
	public DTime StartDate
	{
		get { return getDate( "startdate" ); }
		set { set( "startdate", value ); }
	}
	public DTime ThroughDate
	{
		get { return getDate( "throughdate" ); }
		set { set( "throughdate", value ); }
	}
	public float Amount
	{
		get { return getFloat( "amount" ); }
		set { set( "amount", value ); }
	}
	public float Billed
	{
		get { return getFloat( "billed" ); }
		set { set( "billed", value ); }
	}
	public string Status
	{
		get { return getString( "status" ); }
		set { set( "status", value ); }
	}
	/// <summary>
	/// The getter keeps only the date part of the stored value, and the setter wraps a DateTime
	/// back into a DTime.
	/// </summary>
	public DateTime RaDate
	{
		get { return getDate( "radate" ).Date; }
		set { set( "radate", new DTime( value ) ); }
	}
	public string Remarks
	{
		get { return getString( "remarks" ); }
		set { set( "remarks", value ); }
	}

	public string ClaimAdjustmentRemarks
	{
		get { return getString( "cas" ); }
		set { set( "cas", value ); }
	}
	public string LQRemarks
	{
		get { return getString( "lq" ); }
		set { set( "lq", value ); }
	}
	public string ProcedureCode
	{
		get { return getString( "proc_code" ); }
		set { set( "proc_code", value ); }
	}
}
/// <summary>
/// Unlike RAClaim it carries no DBTable attribute, and its date columns use underscored names
/// (start_date, through_date). It adds the voided ICN column.
/// </summary>
public class ReportClaim : DBItem<ReportClaim>
{
	public string Provider
	{
		get { return getString( "provider" ); }
		set { set( "provider", value ); }
	}
	public string MemberID
	{
		get { return getString( "member" ); }
		set { set( "member", value ); }
	}
	public long ICN
	{
		get { return ( long )getULong( "icn" ); }
		set { set( "icn", value ); }
	}
	public long VoidedICN
	{
		get { return ( long )getULong( "voided" ); }
		set { set( "voided", value ); }
	}
	public DTime StartDate
	{
		get { return getDate( "start_date" ); }
		set { set( "start_date", value ); }
	}
	public DTime ThroughDate
	{
		get { return getDate( "through_date" ); }
		set { set( "through_date", value ); }
	}
	public float Amount
	{
		get { return getFloat( "amount" ); }
		set { set( "amount", value ); }
	}
	public string Status
	{
		get { return getString( "status" ); }
		set { set( "status", value ); }
	}
	public DateTime RaDate
	{
		get { return getDate( "radate" ).Date; }
		set { set( "radate", new DTime( value ) ); }
	}
}

namespace Claiming
{
	public class Task : DBItem<Task>
	{
		/// <summary>
		/// Numbering starts at 1, so Claim=1, Void=2, PA=3 and so on up to X12Void=7. Type stores
		/// the plain int, so a stored 0 casts to a value outside the named members.
		/// </summary>
		public enum Types { Claim = 1, Void, PA, Eligibility, View, X12Claim, X12Void };

		public DTime ServiceDate
		{
			get { return getDate( "servicedate" ); }
			set { set( "servicedate", value ); }
		}
		public string Medicaid
		{
			get { return getString( "medicaid" ); }
			set { set( "medicaid", value ); }
		}
		public string Provider
		{
			get { return getString( "provider" ); }
			set { set( "provider", value ); }
		}
		public string Text
		{
			get { return getString( "task" ); }
			set { set( "task", value ); }
		}
		public DTime CreateTime
		{
			get { return getDate( "createtime" ); }
			set { set( "createtime", value ); }
		}
		public DTime EndTime
		{
			get { return getDate( "endtime" ); }
			set { set( "endtime", value ); }
		}
		public string UID
		{
			get { return getString( "uid" ); }
			set { set( "uid", value ); }
		}
		public string Local
		{
			get { return getString( "local" ); }
			set { set( "local", value ); }
		}
		public int Sort
		{
			get { return getInt( "sort" ); }
			set { set( "sort", value ); }
		}
		public Types Type
		{
			get { return ( Types )getInt( "type" ); }
			set { set( "type", ( int )value ); }
		}
	}

	public class PAProvider : DBItem<PAProvider>
	{
		/// <summary>
		/// Parses a "PROC-MOD" token. For example, " 99213-25 " gives Proc "99213" and Modifier
		/// "25", and "T1019" gives an empty Modifier. Only the first two dash-separated parts are
		/// used.
		/// </summary>
		public class ProcCode
		{
			public ProcCode( string text )
			{
				string[] arr = text.Trim().Split( '-' );
				Proc = arr[ 0 ];
				Modifier = arr.Length > 1 ? arr[ 1 ] : string.Empty;
			}
			public string Proc { get; set; }
			public string Modifier { get; set; }
		}

		/// <summary>
		/// Drops the cache so the next Load call queries the table again.
		/// </summary>
		public static void Reset()
		{
			all_ = null;
		}
		/// <summary>
		/// Queries only while the cache is null. The first call returns LoadList's result, and
		/// later calls return true without touching the database until Reset. The cache is assigned
		/// whatever LoadList filled, whatever res is.
		/// </summary>
		public static bool Load( IDbConnection conn )
		{
			if ( all_ == null )
			{
				List_t list = new List_t();

				bool res = DBItem<PAProvider>.LoadList( CMN.DB.Select( "select * from " + DBTable, conn ), list );

				// Keys are MemberId values. Find and HasAny look up their medicaid argument
				// against these keys.
				all_ = list.GroupBy( t => t.MemberId )
					.ToDictionary( t => t.Key, t => t.ToList() );

				return res;
			}
			else return true;
		}

		/// <summary>
		/// Keeps the member's entries whose inclusive StartDate..EndDate range covers serviceDate
		/// and whose codes contain proc; modifiers are ignored here. If two ranges overlap the
		/// service date, the one with the earlier StartDate is returned. The result is null when
		/// the member has no entries or nothing matches.
		/// </summary>
		public static PAProvider Find( DateTime serviceDate, string medicaid, string proc )
		{
			if ( !all_.ContainsKey( medicaid ) ) return null;
			IEnumerable<PAProvider> src= all_[medicaid].Where( p => p.StartDate <= serviceDate && p.EndDate >= serviceDate && p.ProcedureCodes.Any( c => c.Proc == proc ) );
			return src.Any() ? src.OrderBy( f => f.StartDate ).First() : null;
		}
		public static bool HasAny( string medicaid )
		{
			return all_.ContainsKey( medicaid );
		}
		public string MemberId
		{
			get { return getString( "MemberId" ); }
			set { set( "MemberId", value ); }
		}
		public string Status
		{
			get { return getString( "Status" ); }
			set { set( "Status", value ); }
		}
		public string Ref
		{
			get { return getString( "REF" ); }
			set { set( "REF", value ); }
		}
		public string ProviderName
		{
			get { return getString( "ProviderName" ); }
			set { set( "ProviderName", value ); }
		}
		public string PANumber
		{
			get { return getString( "PANumber" ); }
			set { set( "PANumber", value ); }
		}
		public string COS
		{
			get { return getString( "COS" ); }
			set { set( "COS", value ); }
		}
		public float AllowedUnits
		{
			get { return getFloat( "AllowedUnits" ); }
			set { set( "AllowedUnits", value ); }
		}
		public float UsedUnits
		{
			get { return getFloat( "UsedUnits" ); }
			set { set( "UsedUnits", value ); }
		}
		public float AllowedAmount
		{
			get { return getFloat( "AllowedAmount" ); }
			set { set( "AllowedAmount", value ); }
		}
		public float Rate
		{
			get { return getFloat( "Rate" ); }
			set { set( "Rate", value ); }
		}
		public float UsedAmount
		{
			get { return getFloat( "UsedAmount" ); }
			set { set( "UsedAmount", value ); }
		}
		public string Codes
		{
			get { return getString( "Codes" ); }
			set { set( "Codes", value ); }
		}
		public string FirstName
		{
			get { return getString( "FirstName" ); }
			set { set( "FirstName", value ); }
		}
		public string LastName
		{
			get { return getString( "LastName" ); }
			set { set( "LastName", value ); }
		}
		public string MiddleName
		{
			get { return getString( "MiddleName" ); }
			set { set( "MiddleName", value ); }
		}
		/// <summary>
		/// With Last "Lee", First "Ann" and an empty middle name, this gives "Lee, Ann" because
		/// Trim removes the trailing space.
		/// </summary>
		public string FullName
		{
			get { return ( LastName + ", " + FirstName + " " + MiddleName ).Trim(); }
		}
		public string Name
		{
			get { return ProviderName; }
		}
		public string Provider
		{
			get { return Ref; }
		}
		public string Phone
		{
			get { return getString( "Phone" ); }
		}
		/// <summary>
		/// Both range bounds are cut to the date part, so Find compares whole days.
		/// </summary>
		public DateTime StartDate
		{
			get { return getDate( "StartDate" ).Value.Date; }
			set { set( "StartDate", new DTime( value ) ); }
		}
		public DateTime EndDate
		{
			get { return getDate( "EndDate" ).Value.Date; }
			set { set( "EndDate", new DTime( value ) ); }
		}

		/// <summary>
		/// Joins each matching code as Proc-Modifier and trims a dangling dash when there is no
		/// modifier. For example, Codes "99213-25,99213,T1019" with proc "99213" gives
		/// "99213-25,99213".
		/// </summary>
		public string CodesText( string proc )
		{
			List<ProcCode> found = ProcedureCodes.Where( p => p.Proc == proc ).ToList();
			return found.Any() ? string.Join( ",", found.Select( c => ( c.Proc + "-" + c.Modifier ).Trim( '-', ' ' ) ) ) : string.Empty;
		}

		/// <summary>
		/// Reparsed from Codes on every access. Split returns at least one element, so an empty
		/// Codes string yields a single ProcCode with an empty Proc rather than an empty list.
		/// </summary>
		public List<ProcCode> ProcedureCodes
		{
			get
			{
				string[] codes = Codes.Split( ',' );
				return codes.Any() ? codes.Select( s => new ProcCode( s ) ).ToList() : new List<ProcCode>();
			}
		}

		/// <summary>
		/// Shared by every PAProvider call. Null means not yet loaded.
		/// </summary>
		private static Dictionary<string, List<PAProvider>> all_ = null;
	}
}
