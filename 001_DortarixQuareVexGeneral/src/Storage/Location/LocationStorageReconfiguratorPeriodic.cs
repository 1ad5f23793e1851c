/*
 * Runs the base reconfigurator's Reconfigure on a System.Threading.Timer. The timer is created in
 * the constructor and can be rescheduled through ChangeTimer. Dispose stops and releases it.
 * Exceptions in the timer callback are traced and swallowed.
 */
using System;
using System.Threading;

using Dortarix.Tools.DB;
using Dortarix.Tools.Remoting;
using Dortarix.Tools.Trace;

using Dortarix.QuareVex.General.Remoting;

namespace Dortarix.QuareVex.General.Storage.Location
{
    [Serializable]
    public class LocationStorageReconfiguratorPeriodic<T> : LocationStorageReconfigurator<T>
        where T : ILocationStorage
    {
        // properties
        public int DueTime { get; protected set; }
        /// <summary>
        /// Both properties are in milliseconds as passed to Timer. Timeout.Infinite in DueTime
        /// means not scheduled, and in Period means fire once.
        /// </summary>
        public int Period { get; protected set; }

        // constructors
        public LocationStorageReconfiguratorPeriodic(T locationStorage, string componentName, bool twoWayReconfiguration, TraceClientBase tracer)
            : this(locationStorage, componentName, twoWayReconfiguration, tracer, Timeout.Infinite, Timeout.Infinite)
        {
        }

        public LocationStorageReconfiguratorPeriodic(T locationStorage, string componentName, bool twoWayReconfiguration, TraceClientBase tracer,
                                                     int dueTime, int period)
            : base(locationStorage, componentName, twoWayReconfiguration, tracer)
        {
            // Set before the timer exists, so they already hold the schedule when the first
            // callback runs.
            DueTime = dueTime;
            Period = period;

            // Created last, after the base constructor, because a due time of 0 can fire on a pool
            // thread straight away. The two-argument-shorter constructor passes Infinite for both
            // values, so no callback runs until ChangeTimer is called.
            LocationStorageReconfiguratorTimer = new Timer(LocationStorageReconfiguratorTimerCB,
                                                  new AsyncState(), dueTime, period);
        }

        // Change Due Time and Period
        public bool ChangeTimer(int dueTime, int period)
        {
            // Returns false once the timer has been cleaned up and the property is null. Otherwise
            // it returns the Timer.Change result.
            bool result = LocationStorageReconfiguratorTimer?.Change(dueTime, period) == true;
            if (result)
            {
                // Only a successful reschedule updates the recorded schedule.
                DueTime = dueTime;
                Period = period;
            }
            return result;
        }

        // Clean Location Storage Reconfigurator Timer

        protected void CleanLocationStorageReconfiguratorTimer()
        {
            if (LocationStorageReconfiguratorTimer != null)
            {
                // note: we need to call Change() before Dispose() because of a .NET bug
                LocationStorageReconfiguratorTimer.Change(Timeout.Infinite, Timeout.Infinite);
                LocationStorageReconfiguratorTimer.Dispose();
                // Nulling the property makes later cleanup calls no-ops and makes ChangeTimer
                // return false.
                LocationStorageReconfiguratorTimer = null;
                // Resetting both values shows the timer as not scheduled.
                DueTime = Timeout.Infinite;
                Period = Timeout.Infinite;
            }
        }

        // Location Storage Reconfigurator Timer Callback

        protected void LocationStorageReconfiguratorTimerCB(object state)
        {
            try
            {
                ((AsyncState)state).SetInstance();

                // Reconfigure comes from the base class, and null is its argument on every timer
                // tick.
                Reconfigure(null);
            }
            catch (Exception e)
            {
                // Catching here keeps an exception from escaping onto the timer's pool thread,
                // where an unhandled exception would end the process. Tracer may be null, in which
                // case the error is dropped.
                Tracer?.WriteAll(Level.EXCEPTION, "<< ", "LocationStorageReconfiguratorPeriodic", "::", "LocationStorageReconfiguratorTimerCB", " + Ex:", e);
            }
        }

        // properties - location storage reconfigurator timer
        protected Timer LocationStorageReconfiguratorTimer { get; set; }

        protected override void Dispose(bool disposing)
        {
            try
            {
                // The finalizer path (disposing false) leaves the timer alone.
                if (disposing)
                {
                    // Free managed resources

                    try
                    {
                        // Any exception from cleanup is ignored so disposal continues.
                        CleanLocationStorageReconfiguratorTimer();
                    }
                    catch
                    {
                    }
                }
            }

            finally
            {
                // Runs even if the timer cleanup threw, so the base always releases its own
                // resources.
                base.Dispose(disposing);
            }
        }
    }
}
