/*
 * Caches services by service day, provider and Medicaid id, with one store for each entry in
 * Service.Loader.All. Validate creates the stores on first use, and each store fetches in chunks
 * only the days it has not recorded. The static Get joins the stores' lists for each key, and
 * Events wraps each joined list in a ServiceEvent. Reset throws away all stores and their data, so
 * the next Validate loads everything again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using CMN;

namespace Billing {
  public static class ServiceCache {
    public class Storage : Dictionary<EventKey, List<Service>> {
      public List<EventKey> AllKeys {
        get { return Keys.ToList(); }
      }

      /// <summary>
      /// Holds every day a Load has covered: true if a service landed on it, false otherwise.
      /// Validate treats only days absent from this map as missing.
      /// </summary>
      private Dictionary<DateTime, bool> dates = new Dictionary<DateTime, bool>();

      public Storage(Service.Loader loader) {
        loader_ = loader;
      }

      public void Load(IDbConnection conn, DateTime from, DateTime to) {
        for (var d = from; d <= to; d = d.AddDays(1)) {
          dates[d] = false;
        }

        // The results are appended to the existing lists. Keys already in the range are not
        // removed first.
        var services = loader_.Func(loader_.DB, from, to, conn, null, null);
        services.ForEach(t => Add(t));
      }

      private void Add(Service service) {
        // Services whose Medicaid contains "private" in any letter case are never stored, so they
        // do not reach Get, Events or AllKeys.
        if (service.Medicaid.ToLower().Contains("private")) return;

        var k = new EventKey { Date = service.ServiceDate, Provider = service.TELBELIAProviderId, Medicaid = service.Medicaid };
        if (!ContainsKey(k)) this[k] = new List<Service>();
        this[k].Add(service);
        dates[k.Date] = true;
      }

      /// <summary>
      /// Makes certain that the cache contains all Services for the date range
      /// in from-to.  If not, it loads services for missing dates from the database.
      /// </summary>
      /// <returns>true if there was a day that had to be loaded</returns>
      public bool Validate(IDbConnection conn, DateTime from, DateTime to, int step = 30) {
        // Splits the missing days into chunks in the same way as RACache. For example, with
        // missing Jan 1–31 and Mar 5 and step 30, it loads Jan 1–31 and then Mar 5. Every day
        // between a chunk's ends is loaded, and the method returns true if any day was missing.
        var missed = new List<DateTime?>();
        for (var d = from; d <= to; d = d.AddDays(1)) {
          if (!dates.ContainsKey(d)) missed.Add(d);
        }
        bool needLoad = missed.Any();
        while (missed.Any()) {
          var dFrom = missed.First().Value;
          var dTo = missed.LastOrDefault(d => d.Value <= dFrom.AddDays(step));
          if (dTo == null) dTo = missed.Last();
          missed.RemoveAll(d => (d >= dFrom && d <= dTo));
          Load(conn, dFrom, dTo.Value);
        }
        return needLoad;
      }

      public Dictionary<EventKey, List<Service>> Get(DateTime date, string provider, string medicaid) {
        return Get(date, date, provider, medicaid);
      }
      public Dictionary<EventKey, List<Service>> Get(DateTime from, DateTime to, string provider, string medicaid) {
        var services = new Dictionary<EventKey, List<Service>>();
        var medicaidKeys = string.IsNullOrEmpty(medicaid) ? null : medicaid.Split(new string[] { ",", ";", " " }, StringSplitOptions.RemoveEmptyEntries);
        var providerKeys = string.IsNullOrEmpty(provider) ? null : new string[] { provider };

        var keys = new List<EventKey>();
        // When both filters are given, it builds every date, id and provider combination and looks
        // each one up. For example, Jan 1–3 with Medicaid "A,B" and one provider gives 6 candidate
        // keys, and keys with no stored list are skipped.
        if (medicaidKeys != null && providerKeys != null) {
          var dates = new List<DateTime>();
          for (var d = from; d <= to; d = d.AddDays(1)) dates.Add(d);
          keys = dates.SelectMany(d => medicaidKeys.SelectMany(m => providerKeys.Select(p => new EventKey { Date = d, Provider = p, Medicaid = m }))).ToList();
        } else {
          // Without both filters, it scans all stored keys in the range and then narrows them by
          // provider and Medicaid id.
          keys = Keys.Where(k => k.Date >= from && k.Date <= to).ToList();
          if (providerKeys != null) keys.RemoveAll(k => !providerKeys.Contains(k.Provider));
          if (medicaidKeys != null) keys.RemoveAll(k => !medicaidKeys.Contains(k.Medicaid));
        }

        keys.ForEach(k => {
          if (this.ContainsKey(k)) services.Add(k, this[k]);
        });
        return services;
      }

      private Service.Loader loader_;
    }

    /// <summary>
    /// Builds a new list for each key and appends every store's services to it, so the stored lists
    /// are not changed.
    /// </summary>
    public static Dictionary<EventKey, List<Service>> Get(DateTime from, DateTime to, string provider, string medicaid) {
      var services = new Dictionary<EventKey, List<Service>>();
      foreach (var storage in storages_) {
        foreach (var kvp in storage.Get(from, to, provider, medicaid)) {
          if (!services.ContainsKey(kvp.Key)) services[kvp.Key] = new List<Service>();
          services[kvp.Key].AddRange(kvp.Value);
        }
      }
      return services;
    }

    public static Dictionary<EventKey, ServiceEvent> Events(DateTime from, DateTime to, string provider, string medicaid) {
      var events = new Dictionary<EventKey, ServiceEvent>();
      var services = Get(from, to, provider, medicaid);
      // Each stored list holds at least one service, because lists are created only in Add. The
      // event's DB is taken from the first service.
      foreach (var kvp in services) events[kvp.Key] = new ServiceEvent(kvp.Key.Date, kvp.Value.First().DB, kvp.Key.Provider, kvp.Key.Medicaid, kvp.Value);
      return events;
    }

    public static void Reset() {
      // Replaces the store list instead of clearing it, so one store is created for each loader
      // and all cached days are forgotten.
      storages_ = new List<Storage>();
      foreach (var loader in Service.Loader.All) storages_.Add(new Storage(loader));
    }
    public static void Validate(IDbConnection conn, DateTime from, DateTime to, int step = 30) {
      // Before the first Reset or Validate there are no stores, and Get returns an empty result.
      // The per-store result of Validate is discarded here.
      if (!storages_.Any()) Reset();
      foreach (var storage in storages_) storage.Validate(conn, from, to, step);
    }

    public static List<EventKey> AllKeys(DateTime from, DateTime to, string provider, string medicaid) {
      var keys = storages_.SelectMany(s => s.AllKeys).Distinct().Where(r => (r.Date >= from && r.Date <= to)).ToList();
      // Tests Medicaid as a substring of the raw argument, unlike the split ids Get uses.
      if (!string.IsNullOrEmpty(medicaid)) keys.RemoveAll(r => !medicaid.Contains(r.Medicaid));
      if (!string.IsNullOrEmpty(provider)) keys.RemoveAll(r => provider != r.Provider);
      return keys;
    }

    private static List<Storage> storages_ = new List<Storage>();
  }
}
