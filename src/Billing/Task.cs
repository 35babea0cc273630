using System.Data;
using System.Xml;
using sql;
using CMN;
using Utils;
using System.Security.Cryptography;
using System.Text;
using System;

namespace Billing
{
    public class Task : DBItem<Task>
    {
        public int Total { get { return getInt("TOTAL"); } }
        public string Medicaid { get { return rec == null ? "" : rec.getString("memberID"); } }
        public DateTime StartDate { get { return DTime.fromMMddyyyy(getString("fromDate"), "/").Date; } }
        /// <summary>
        /// Works on a copy, so this object's own "task" value stays plain text. The insert id and
        /// error message are discarded, leaving only the success flag.
        /// </summary>
        public bool DBSaveMessage(sql.http_db conn)
        {
            Utils.Record rc = new Utils.Record();
            foreach (string k in Keys) rc[k] = this[k];
            string id = rc.getString("task");
            byte[] buf = Encoding.UTF8.GetBytes(id);
            buf = Pack.GZipCompress(buf);
            buf = Pack.Encrypt(buf, FTPUtils.Key16, FTPUtils.Key32, PaddingMode.PKCS7);
            rc["task"] = Convert.ToBase64String(buf);
            uint insert_id = 0;
            string e_msg = "";
            return conn.Insert("billing__tasks", rc, ref e_msg, ref insert_id);
        }
        public CMN.Record rec = null;
        private TaskResult res = null;
        public Task() 
        { 
        }

        public Task(string xml, string provider, int sort, bool local = false)
        { 
            set("task",xml);
            set("provider", provider);
            set("sort", sort);
            // When local is true, the task is stamped with the upper-cased machine name under
            // "local".
            if(local) set("local",System.Environment.MachineName.ToUpper()); 
        }

        public string Text { get { return getString("task"); } }
        public enum Statuses { None=0, Processed=1, Finished=3 };
        public uint Status { get { return getUInt("status"); } set { set("status", value); } }
        public int Priority { get { return getInt("sort"); } }
        public string Provider { get { return getString("provider"); } }
        public TaskResult Result { get { return res; } }
        public static Task Load(uint id, string uid, IDbConnection conn)
        {
            Task.List_t tkt = new List_t();

            string sql = "select * from billing.tasks where id=" + id + " and uid ";
            // A null uid matches rows whose uid is NULL; otherwise backslashes and single quotes
            // are doubled before the value is quoted.
            if (uid != null) sql += " ='" + uid.Replace("\\", "\\\\").Replace("'", "''") + "'"; else sql += " is null ";
            sql += "  LOCK IN SHARE MODE";
            // Returns null unless exactly one row matched.
            if (Task.LoadList(DB.QueryCommand(sql, conn, null), tkt) && tkt.Count == 1)
            {
                return tkt[0];
            }
            else return null;
        }
        public bool Parse()
        {
            rec = null;
            res = null;
            string msg = "";
            try
            {
                // Text without an XML declaration is first tried as Base64; if that decode throws,
                // the raw text is kept for the next check.
                if (!Text.Contains("<?xml")) msg = Pack.FromBase64(Text);
                else msg = Text;
            }
            catch (Exception)
            {
                msg = Text;
            }
            // A missing declaration here means the DBSaveMessage format: Base64, then decrypt,
            // then decompress, the reverse of its order.
            if (!msg.Contains("<?xml"))
            {
                byte[] buf = Convert.FromBase64String(msg);
                buf = Pack.Decrypt(buf, FTPUtils.Key16, FTPUtils.Key32, PaddingMode.PKCS7);
                buf = Pack.GZipDecompress(buf);
                msg = Encoding.UTF8.GetString(buf);
            } 
            XmlTextReader xml = new XmlTextReader(msg, XmlNodeType.Element, null);
            // A null resolver keeps the reader from loading external resources named in the
            // message.
            xml.XmlResolver = null;
            while (xml.Read())
            {
                if (xml.Name.ToLower() == "todo")
                {
                    rec = new CMN.Record();
                    res = new TaskResult();
                    for (int i = 0; i < xml.AttributeCount; i++)
                    {
                        xml.MoveToAttribute(i);
                        rec[xml.Name] = xml.Value;
                    }
                    break;
                }
            }
            xml.Close();
            return rec != null && res != null;
        }
        public bool IsVoid { get { return rec != null && rec.getString("type") == "void_claim"; } }
        public bool IsView { get { return rec != null && rec.getString("type") == "view_claims"; } }
        public bool IsEligibility { get { return rec != null && rec.getString("type") == "view_eligibility"; } }
        public bool IsCreate { get { return rec != null && rec.getString("type") == "create_claim"; } }
        public bool IsPA { get { return rec != null && rec.getString("type") == "view_pa"; } }
    }
}
