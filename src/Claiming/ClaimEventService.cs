/*
 * Captures a snapshot of one billing service tied to a claim package event, stored as named fields
 * in the DBItem base. The two-argument constructor copies the service's values and the event's UID
 * into those fields. The properties have no setters, so nothing in this class changes the fields
 * after construction.
 */
using System;
using DBB;
using CMN;

namespace Claiming
{
    public class ClaimEventService : DBItem<ClaimEventService>
    {
        #region constructive
        /// <summary>
        /// Creates an item with no fields set.
        /// </summary>
        public ClaimEventService()
        {
        }

        public ClaimEventService(ClaimPackageEvent serviceEvent, Billing.Service service)
        {
            set("db", service.DB.ToString().ToLower());
            set("serviceId", service.ServiceId);
            set("eventUID", serviceEvent.UID);
            set("status", (int)service.Status);
            set("shift", service.Shift);
            set("adhlevel", service.ADHLevel);
            set("units", service.Units);
            set("specialUnits", service.SpecialUnits);
            set("plannedUnits", service.PlannedUnits);
            set("date", new DTime(service.ServiceDate));
        }

        #endregion

        public string DB
        {
            get { return getString("db"); }
        }

        public int ServiceId
        {
            get { return getInt("serviceId"); }
        }

        public string EventUID
        {
            get { return getString("eventUID"); }
        }

        public DTime Date
        {
            get { return getDate("date"); }
        }

        public int Units
        {
            get { return getInt("units"); }
        }

        public int SpecialUnits
        {
            get { return getInt("specialUnits"); }
        }

        public int PlannedUnits
        {
            get { return getInt("plannedUnits"); }
        }

        public int AdhLevel
        {
            get { return getInt("adhlevel"); }
        }

        public string Shift
        {
            get { return getString("shift"); }
        }

        public Billing.Service.Statuses Status
        {
            get { return (Billing.Service.Statuses)getInt("status"); }
        }
    }
}
