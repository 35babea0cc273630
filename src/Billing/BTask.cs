using CMN;
using sql;
using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using Utils;

namespace Billing
{
	public class BTask : DBItem<BTask>
	{
		public int Total
		{
			get { return getInt("TOTAL"); }
		}
		public string Medicaid
		{
			get { return rec == null ? "" : rec.getString("memberID"); }
		}
		public DateTime StartDate
		{
			get { return DTime.fromMMddyyyy(getString("fromDate"), "/").Date; }
		}

		/// <summary>
		/// Copies every key into a new record, so this object's own task text stays plain. The
		/// steps run gzip, then encrypt, then Base64, and Parse reverses them in the opposite
		/// order.
		/// </summary>
		public bool DBSaveMessage(http_db conn)
		{
			Utils.Record r = new Utils.Record();
			foreach (string k in Keys)
				r[k] = this[k];
			string task = r.getString("task");
			Byte[] bytes = Encoding.UTF8.GetBytes(task);
			bytes = Pack.GZipCompress(bytes);
			bytes = Pack.Encrypt(bytes, FTPUtils.Key16, FTPUtils.Key32, PaddingMode.PKCS7);
			r["task"] = Convert.ToBase64String(bytes);
			UInt32 id = 0;
			string error = "";
			// The insert's error text and new id are discarded, so callers only learn whether the
			// insert succeeded.
			return conn.Insert("billing__tasks", r, ref error, ref id);
		}
		public CMN.Record rec = null;
		private TaskResult res = null;
		public BTask() {}
		/// <summary>
		/// When local is true, the row is stamped with the upper-cased machine name.
		/// </summary>
		public BTask(string xml, string provider, int sort, Boolean local = false)
		{
			set("task", xml);
			set("provider", provider);
			set("sort", sort);
			if (local == true) set("local", Environment.MachineName.ToUpper());
		}
		public string Text
		{
			get { return getString("task"); }
		}
		public enum Statuses { None = 0, Processed = 1, Finished = 3 }
		public uint Status
		{
			get { return getUInt("status"); }
			set { set("status", value); }
		}
		public int Priority
		{
			get { return getInt("sort"); }
		}
		public string Provider
		{
			get { return getString("provider"); }
		}
		public TaskResult Result
		{
			get { return res; }
		}
		public static BTask Load(UInt32 id, string uid, System.Data.IDbConnection conn)
		{
			DBItem<BTask>.List_t list = new DBItem<BTask>.List_t();
			// A null uid matches rows whose uid is null. Otherwise backslashes and single quotes
			// are doubled inside the quoted value.
			string sql = "select * from billing.tasks where id=" + id + " and uid ";
			if (uid != null)
				sql += " ='" + uid.Replace("\\", "\\\\").Replace("'", "''") + "'";
			else
				sql += " is null ";
			sql += "  LOCK IN SHARE MODE";
			// Returns null unless the query succeeds with exactly one row.
			if (DBItem<BTask>.LoadList(DB.QueryCommand(sql, conn), list) && list.Count == 1)
			{
				return list[0] as BTask;
			}
			return null;
		}

		public bool Parse()
		{
			rec = null;
			res = null;
			string xml = "";
			// Text that lacks an XML declaration is first tried as Base64. If decoding throws, the
			// raw text is kept.
			try
			{
				//case: from database
				if (!Text.Contains("<?xml"))
					xml = Pack.FromBase64(Text);
				else
					//case: from filesystem
					xml = Text;
			}
			catch (Exception)
			{
				xml = Text;
			}
			//Decode if needed, may already be unencoded from the database
			if (!xml.Contains("<?xml"))
			{
				Byte[] bytes = Convert.FromBase64String(xml);
				bytes = Pack.Decrypt(bytes, FTPUtils.Key16, FTPUtils.Key32, PaddingMode.PKCS7);
				bytes = Pack.GZipDecompress(bytes);
				xml = Encoding.UTF8.GetString(bytes);
			}

			// Parses the text as an element fragment. A null resolver stops external resources
			// from being fetched.
			XmlTextReader xr = new XmlTextReader(xml, XmlNodeType.Element, null);
			xr.XmlResolver = null;
			while (xr.Read())
			{
				if (xr.Name.ToLower() == "todo")
				{
					rec = new CMN.Record();
					res = new TaskResult();
					for (int i = 0; i < xr.AttributeCount; i++)
					{
						xr.MoveToAttribute(i);
						rec[xr.Name] = xr.Value;
					}
					break;
				}
			}
			xr.Close();
			return rec != null && res != null;
		}
		public bool IsVoid
		{
			// Each type flag is false before a successful Parse.
			get { return rec != null && rec.getString("type") == "void_claim"; }
		}
		public bool IsView
		{
			get { return rec != null && rec.getString("type") == "view_claims"; }
		}
		public bool IsEligibility
		{
			get { return rec != null && rec.getString("type") == "view_eligibility"; }
		}
		public bool IsCreate
		{
			get { return rec != null && rec.getString("type") == "create_claim"; }
		}
		public bool IsPA
		{
			get { return rec != null && rec.getString("type") == "view_pa"; }
		}
	}
}
