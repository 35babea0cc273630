/*
 * Holds the form's database connection and caches and fills the services grid. The constructor
 * sets the default range, from the first of the month to today, then makes loading and every
 * change of the dates or Medicaid filter call FillLines. FillLines refreshes the caches for the
 * range and rebuilds AllLines. It then adds one grid row per line and tags it with its EventKey,
 * and FillLine finds the row by that tag to write its cells. CheckedLines maps ticked rows back to
 * their lines through the same tag.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace Billing
{
    /// <summary>
    /// The services grid: one line per day, provider and Medicaid ID of the chosen dates, filled when
    /// the form opens and again when the dates or the Medicaid filter change.
    /// </summary>
    public partial class BillingManagerForm
    {
        /// <summary>
        /// This one connection is shared by the grid fills and the import savers.
        /// </summary>
        private IDbConnection conn = CMN.Adapt.Open;
        private sql.http_db httpconn_ = new sql.http_db();
        /// <summary>Remittance error codes and their descriptions; null until the next fill reads them.</summary>
        private Dictionary<string, string> raCodes = null;
        private ServiceSheet eSheet = new ServiceSheet();
        private Client.MedDict_t clients_ = new Client.MedDict_t();
        /// <summary>
        /// Replaced whole on each fill; grid row tags index into it.
        /// </summary>
        private Dictionary<EventKey, ServiceEvent> AllLines = new Dictionary<EventKey, ServiceEvent>();

        public BillingManagerForm()
        {
            InitializeComponent();
            // Subtracts the days past the first; on the 17th this adds -16 and gives the 1st.
            // These values are set before the handlers below are attached, so they do not start a
            // fill.
            dtpFrom.Value = DateTime.Today.AddDays(1 - DateTime.Today.Day);
            dtpTo.Value = DateTime.Today;
            Load += (s, e) => FillLines();
            dtpFrom.ValueChanged += (s, e) => FillLines();
            dtpTo.ValueChanged += (s, e) => FillLines();
            teMedicaidFilter.TextChanged += (s, e) => FillLines();
        }

        private IEnumerable<ServiceEvent> CheckedLines
        {
            get
            {
                // true.Equals is false for null or unticked cells, so only ticked rows are kept.
                // ToList takes a snapshot.
                return gvServices.Rows.Cast<DataGridViewRow>().Where(r => true.Equals(r.Cells[cCheck.Index].Value)).Select(r => AllLines[(EventKey)r.Tag]).ToList();
            }
        }

        private void FillLines()
        {
            // Time of day is dropped, so the range runs whole days.
            DateTime from = dtpFrom.Value.Date, to = dtpTo.Value.Date;
            // The caches are checked for the range before ServiceCache.Events reads them below.
            ServiceCache.Validate(conn, from, to);
            RACache.Validate(conn, from, to);
            Claiming.PAProvider.Load(conn);
            // Error descriptions are read only when raCodes is null. Resetting it to null makes
            // the next fill read them again. A code stored twice keeps its last description.
            if (raCodes == null)
            {
                var errors = new Claiming.RAError.List_t();
                Claiming.RAError.LoadList(CMN.DB.Select("select * from " + Claiming.RAError.DBTable, conn), errors);
                raCodes = new Dictionary<string, string>();
                errors.ForEach(e => raCodes[e.Code] = e.Description);
            }
            // Clients are read again on every fill, so edits to the client table appear at the
            // next refresh.
            clients_.Clear();
            Client.Load(conn, clients_);

            AllLines = ServiceCache.Events(from, to, null, teMedicaidFilter.Text);
            gvServices.Rows.Clear();
            foreach (var line in AllLines.Values.OrderBy(l => l.Date).ThenBy(l => l.Medicaid))
            {
                // The row's Tag must be set before FillLine, which finds the row by that tag.
                int i = gvServices.Rows.Add();
                gvServices.Rows[i].Tag = line.Key;
                FillLine(line.Key);
            }
        }

        /// <summary>Writes the line's values into its grid row.</summary>
        private void FillLine(EventKey key)
        {
            var line = AllLines[key];
            Client client;
            // Lines whose Medicaid ID has no client get a null Client.
            line.Client = clients_.TryGetValue(line.Medicaid, out client) ? client : null;
            // EventKey compares by value, so an equal key built elsewhere still finds the row.
            var row = gvServices.Rows.Cast<DataGridViewRow>().First(r => key.Equals(r.Tag));
            row.Cells[cName.Index].Value = line.FullName;
            row.Cells[cMedicaid.Index].Value = line.Medicaid;
            row.Cells[cDate.Index].Value = DTime.ToMMddyyyy(line.Date, "/");
            row.Cells[cProvider.Index].Value = line.ProviderId;
            row.Cells[cProc.Index].Value = line.Proc.ToString();
            row.Cells[cUnits.Index].Value = line.Units;
            row.Cells[cToBill.Index].Value = "$" + Math.Round(line.ToBill, 2);
            row.Cells[cPaid.Index].Value = "$" + Math.Round(line.Paid, 2);
            row.Cells[cStatus.Index].Value = ServiceLineStatus.GetTitle(line.Status.Type);
            row.Cells[cPA.Index].Value = line.Pa == null ? "" : line.Pa.MedicaidNumber + " " + line.Pa.DatesString;
            row.Cells[cICD10.Index].Value = line.ICDText.Replace("\n", "; ");
            // Codes with a known description show as code and description; unknown codes show
            // alone.
            row.Cells[cErrors.Index].Value = string.Join("; ", line.LastError.Select(c => raCodes.ContainsKey(c) ? c + " " + raCodes[c] : c));
        }
    }
}
