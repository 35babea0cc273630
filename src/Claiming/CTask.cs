/*
 * Maps one claiming task row, with each property reading or writing a single column through the
 * DBItem getters and setters.
 */
using System;
using CMN;

namespace Claiming
{
	public class CTask : DBItem<CTask>
	{
		/// <summary>
		/// The date columns are read and written as DTime values.
		/// </summary>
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
		/// <summary>
		/// The enum values start at 1: Claim=1, Void=2, PA=3, Eligibility=4, View=5, X12Claim=6,
		/// X12Void=7.
		/// </summary>
		public enum Types { Claim = 1, Void, PA, Eligibility, View, X12Claim, X12Void };
		public Types Type
		{
			// The stored int is cast without a range check, so a missing column gives 0, which
			// matches no named type.
			get { return (Types)getInt( "type" ); }
			set { set( "type", (int)value ); }
		}
		public int ServiceLineId
		{
			get { return getInt( "servicelineid" ); }
			set { set( "servicelineid", value ); }
		}
		public CTask() {}
	}
}
