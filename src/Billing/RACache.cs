/*
 * Keeps two in-memory stores of remittance lines grouped by service day, provider and Medicaid id:
 * one filled from the main RALine table and one from a "recent" table. Validate fills both for the
 * days each has not yet fetched. The static Get methods read both stores and merge them, with the
 * main store winning on duplicate ICNs in the single-key lookup. Reset and ResetRecent empty each
 * store separately, so the next Validate fetches those days again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using CMN;

namespace Billing {
  public static class RACache {
    public class Storage : Dictionary<EventKey, List<Claiming.RALine>> {
      public void Reset() {
        Clear();
        dates.Clear();
      }
      public List<EventKey> AllKeys {
        get { return Keys.ToList(); }
      }

      /// <summary>
      /// Holds every day a ReLoad has covered: true if at least one line landed on it, false
      /// otherwise. Load treats only days missing from this map as unfetched, so a day with no
      /// lines is not queried again.
      /// </summary>
      private Dictionary<DateTime, bool> dates = new Dictionary<DateTime, bool>();
      private bool isRecent = false;

      public Storage(string table, bool recent = false) {
        tbl_ = table;
        isRecent = recent;
      }

      /// <summary>
      /// Marks each day before loading so that empty days also count as fetched. For the recent
      /// table it joins the claim-error keys for each line's ICN into EOB, e.g. errors X and Y give
      /// "X,Y".
      /// </summary>
      public void ReLoad(IDbConnection conn, DateTime from, DateTime to) {
        for (var d = from; d <= to; d = d.AddDays(1)) {
          dates[d] = false;
        }

        // Remove from the cache anything that we're about to load 
        // so that we don't end up with doubles.
        var kills = Keys.Where(k => (k.Date >= from && k.Date <= to)).ToList();
        kills.ForEach(k => Remove(k));

        var lines = Claiming.RALine.Load(conn, from, to, tbl_);
        var errors = new Dictionary<ulong, ClaimError.SDict_t>();
        if (isRecent) ClaimError.Load(conn, from, to, errors);
        foreach (var line in lines) {
          Add(line);
          if (isRecent && errors.ContainsKey(line.ICN)) line.EOB = string.Join(",", errors[line.ICN].Keys);
        }
      }
      private void Add(Claiming.RALine line) {
        // The key keeps only the date part of ServiceDate, so all lines for one day, provider and
        // Medicaid id share a list.
        var k = new EventKey { Date = line.ServiceDate.Value.Date, Provider = line.Provider, Medicaid = line.Medicaid };
        if (!ContainsKey(k)) this[k] = new List<Claiming.RALine>();
        this[k].Add(line);
        dates[k.Date] = true;
      }
      /// <summary>
      /// Groups missing days into ranges that start at the first missing day and end at the last
      /// missing day within step days of it. For example, with missing Jan 1–31 and Mar 5 and step
      /// 30, it loads Jan 1–31 and then Mar 5–5. ReLoad clears and refetches every day inside a
      /// range, including days already cached between the gaps.
      /// </summary>
      public void Load(IDbConnection conn, DateTime from, DateTime to, int step=30) {
        var missed = new List<DateTime?>();
        for (var d = from; d <= to; d = d.AddDays(1)) {
          if (!dates.ContainsKey(d)) missed.Add(d);
        }
        while (missed.Any()) {
          var dFrom = missed.First().Value;
          var dTo = missed.LastOrDefault(d => d.Value <= dFrom.AddDays(step));
          if (dTo == null) dTo = missed.Last();
          missed.RemoveAll(d => (d >= dFrom && d <= dTo));
          ReLoad(conn, dFrom, dTo.Value);
        }
      }
      public List<Claiming.RALine> Get(EventKey key) {
        if (ContainsKey(key)) return this[key];
        else return new List<Claiming.RALine>();
      }
      public Dictionary<EventKey, List<Claiming.RALine>> Get(DateTime date, string provider, string medicaid) {
        var lines = new Dictionary<EventKey, List<Claiming.RALine>>();
        // The Medicaid argument may list several ids separated by commas, semicolons or spaces. An
        // empty provider or Medicaid applies no filter on that field.
        var medicaidKeys = string.IsNullOrEmpty(medicaid) ? null : medicaid.Split(new string[] { ",", ";", " " }, StringSplitOptions.RemoveEmptyEntries);
        var providerKeys = string.IsNullOrEmpty(provider) ? null : new string[] { provider };
        // One provider and one id give a direct key lookup. The returned dictionary holds the
        // stored lists themselves, not copies.
        if (medicaidKeys!=null && providerKeys!=null && medicaidKeys.Length==1 && providerKeys.Length==1) {
          // return quickly for a single provider/medicaid combo
          var k = new EventKey() { Date = date, Provider = providerKeys.First(), Medicaid = medicaidKeys.First() };
          if (ContainsKey(k)) lines.Add(k, this[k]);
        } else {
          var keys = Keys.Where(k => k.Date == date && (medicaidKeys == null || medicaidKeys.Contains(k.Medicaid)) && (providerKeys == null || providerKeys.Contains(k.Provider))).ToList();
          keys.ForEach(k => lines.Add(k, this[k]));
        }
        return lines;
      }

      private string tbl_;
    }

    /// <summary>
    /// Both lists are copied first, so the cached lists stay unchanged. A recent line is dropped
    /// when its ICN already appears in the main store's list.
    /// </summary>
    public static List<Claiming.RALine> Get(EventKey key) {
      var lines = cache.Get(key).ToList();
      var recent = recentCache.Get(key).ToList();
      recent.RemoveAll(r => lines.Any(l => l.ICN == r.ICN));
      if (recent.Any()) lines.AddRange(recent);
      return lines;
    }
    /// <summary>
    /// This merge does not compare ICNs. Concat builds a new list for each key, so the lists held
    /// in the main store are not appended to.
    /// </summary>
    public static Dictionary<EventKey, List<Claiming.RALine>> Get(DateTime date, string provider, string medicaid) {
      var lines = cache.Get(date, provider, medicaid);
      foreach (var kvp in recentCache.Get(date, provider, medicaid)) {
        if (!lines.ContainsKey(kvp.Key)) lines[kvp.Key] = new List<Claiming.RALine>();
        lines[kvp.Key] = lines[kvp.Key].Concat(kvp.Value).ToList();
      }
      return lines;
    }
    public static void ResetRecent() {
      recentCache.Reset();
    }
    public static void Reset() {
      cache.Reset();
    }
    /// <summary>
    /// Fetches only days each store has not yet covered. Get reads only what is already cached.
    /// </summary>
    public static void Validate(IDbConnection conn, DateTime from, DateTime to, int step = 30) {
      cache.Load(conn, from, to, step);
      recentCache.Load(conn, from, to, step);
    }
    public static List<EventKey> AllKeys(DateTime from, DateTime to, string provider, string medicaid) {
      var keys = cache.AllKeys.Union(recentCache.AllKeys).Where(r => (r.Date >= from && r.Date <= to)).ToList();
      // Tests Medicaid as a substring of the raw argument, not against the split ids Get uses, so
      // "123;456" keeps keys for both "123" and "456".
      if (!string.IsNullOrEmpty(medicaid)) keys.RemoveAll(r => !medicaid.Contains(r.Medicaid));
      if (!string.IsNullOrEmpty(provider)) keys.RemoveAll(r => provider != r.Provider);
      return keys;
    }

    private static Storage cache = new Storage(DBItem<Claiming.RALine>.DBTable);
    private static Storage recentCache = new Storage("kdcbilling.recent_raline", true);
  }
}
