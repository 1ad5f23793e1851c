/*
 * Keeps a location storage in step with component-location change events by discarding cached
 * component tables, so later lookups reload them from the base service. Reconfigure clears the
 * system table and pushes fresh destinations to OneSocket when it runs in the "#system#" context.
 * It then switches the thread's hosting context to each instance in turn and clears that
 * instance's table. The notifier variant registers an entity with the notifier service for event
 * type 3000 on a worker thread, and routes those events to Reconfigure. A failed registration is
 * retried on a 15-second one-shot timer until it succeeds. A recovered notifier socket triggers a
 * registration check, and re-registration if the check fails.
 */
using System;

using Dortarix.Tools;
using Dortarix.Tools.Remoting;
using Dortarix.Tools.Trace;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.QuareVex.General;
using Dortarix.QuareVex.General.OneSocket;
using Dortarix.QuareVex.General.ThreadPool;

using Dortarix.QuareVex.General.Storage.Location;
using System.Runtime.Remoting.Lifetime;
using System.Threading;

using Dortarix.QuareVex.General.Serialization.Proxys;
using System.Runtime.CompilerServices;

namespace Dortarix.QuareVex.General.Storage.Location
{
    [Serializable]
    public class LocationStorageReconfigurator<T> : ILocationStorageReconfigurator<T>, IDisposable where T : ILocationStorage
    {
        public LocationStorageReconfigurator( T locationStorage, string componentName, bool twoWayReconfiguration, TraceClientBase tracer )
        {
            LocationStorage = locationStorage;
            Tracer = tracer;
            TwoWayReconfiguration = twoWayReconfiguration;
            ComponentName = componentName;
        }

        #region ILocationStorageReconfigurator members

        public T LocationStorage { get; set; }

        public string ComponentName { get; protected set; }

        public bool TwoWayReconfiguration { get; protected set; }

        public TraceClientBase Tracer { get; set; }

        public void Reconfigure( IComponentLocationEventValue eventValue )
        {
            // Captured before the loop, which changes the thread's context. After the loop the
            // thread is left in the context of the last instance in the list.
            string currentInstance = HostingHelper.GetInstanceFromContext();
            Tracer?.WriteAll(Level.debug, ">> ", "Reconfigure", " ", currentInstance);

            IInstanceList instances = LocationStorage.BaseService.Instances;

            // The system table and OneSocket destinations are refreshed only when the caller is
            // already in the system context.
            if ( currentInstance == "#system#" ) {
                ReconfigureSystem(eventValue);
            }

            for ( int i = 0; i < instances.Count; i++ ) {
                string instanceName = instances[i].Name;
                // The context must be switched before clearing, because ClearComponentLocation
                // writes under the Instance key taken from the current context.
                HostingHelper.SetInstanceContext(instanceName);
                ReconfigureInstance(eventValue, instanceName);
            }
        }

        protected virtual void ReconfigureSystem( IComponentLocationEventValue eventValue )
        {
            Tracer?.WriteAll(Level.debug, ">> ", "ReconfigureSystem");

            // The system entry is cleared first; then OneSocket receives destinations fetched
            // fresh from the base service for the system IP version.
            LocationStorage.ClearComponentLocation();
            IBaseService baseService = LocationStorage.BaseService;
            
            OneSocket.OneSocket.UpdateDestinations(baseService.GetAllDestinations(baseService.SystemIPVersion), TwoWayReconfiguration);
        }

        protected virtual void ReconfigureInstance( IComponentLocationEventValue eventValue, string instanceName )
        {
            Tracer?.WriteAll(Level.debug, ">> ", "ReconfigureInstance", " Instance:", instanceName);

            // Virtual so that subclasses can add per-instance work; the base version only clears
            // the current instance's component table.
            LocationStorage.ClearComponentLocation();
        }

        #endregion ILocationStorageReconfigurator members

        /// <summary>
        /// A no-op in this class; the finalizer calls it with false.
        /// </summary>
        protected virtual void Dispose( bool disposing )
        {}

        public void Dispose()
        {
            Dispose(true);
        }

        ~LocationStorageReconfigurator()
        {
            Dispose(false);
        }
    }

    [Serializable]
    public class LocationStorageReconfiguratorNotifier<T> : LocationStorageReconfigurator<T>, ILocationStorageReconfiguratorNotifier<T> where T : ILocationStorage
    {
        /// <summary>
        /// The entity currently registered with the notifier service, or null when none is
        /// registered.
        /// </summary>
        protected LocationStorageReconfiguratorNonRedundantEntity internalReconfiguratorEntity;
        public LocationStorageReconfiguratorNotifier( T locationStorage, string componentName, bool twoWayReconfiguration, TraceClientBase tracer ) : base(locationStorage, componentName, twoWayReconfiguration, tracer)
        {
            // Subscribing to this static event keeps the object reachable. Dispose must run to
            // detach it.
            OneSocket.OneSocket.RecoveredHandler += OnRecoveredSocketHandler;

            // Registration runs on a worker thread, so the constructor does not wait for the
            // notifier service.
            WorkDispatcher.FireAndForget(new Func<bool>(RegisterForNonRedundantNotifications));

        }

        #region ILocationStorageReconfiguratorNotifier members
        public ILocationStorageReconfiguratorEntity ReconfiguratorEntity {
            get {
                return internalReconfiguratorEntity;
            }
        }

        #endregion ILocationStorageReconfiguratorNotifier members

        /// <summary>
        /// Wraps the handler in a RemoteCallBackHandler before adding it to the entity. A null
        /// event context is traced as "NULL".
        /// </summary>
        private void RegisterNonRedundantNotification( IEntity entity, NotifierServiceEventHandler handler, int eventType, string eventContext )
        {
            if ( Tracer != null ) {
                Tracer.WriteAll(Level.trace, entity.GetName(), " REGISTER NOTIFICATION + ", "EVT:", eventType, ", ", "EVTC:", eventContext ?? "NULL");
            }
            entity.AddNotifierServiceEventHandler(new RemoteCallBackHandler(handler), eventType, eventContext);
        }

        /// <summary>
        /// The asynch flag is passed through to UnregisterEntity. The entity is then disposed and
        /// set to null, so a later registration builds a new one.
        /// </summary>
        private void UnRegisterForNonRedundantNotifications( bool asynch )
        {
            if ( internalReconfiguratorEntity != null ) {
                Tracer?.WriteAll(Level.debug, internalReconfiguratorEntity.GetName(),
                                 " UNREGISTER NON-REDUNDANT NOTIFICATIONS");

                internalReconfiguratorEntity.UnregisterEntity(LocationStorage.NotifierService, asynch);
                internalReconfiguratorEntity.Dispose();
                internalReconfiguratorEntity = null;
            }
        }

        protected bool RegisterForNonRedundantNotifications()
        {
            // Registration always runs in the system context. The instance is read after the
            // switch, and the catch block restores that value.
            HostingHelper.SetSystemContext();

            string hostingDomain = LocationStorage.Instance;

            try {
                // Any earlier registration is removed first, so a call after socket recovery
                // replaces the entity instead of adding a second one.
                UnRegisterForNonRedundantNotifications(false);

                if ( internalReconfiguratorEntity == null ) {
                    internalReconfiguratorEntity = new LocationStorageReconfiguratorNonRedundantEntity(ComponentName, Tracer);

                    Tracer?.WriteAll(Level.debug, internalReconfiguratorEntity.GetName(),
                                     " REGISTER NON-REDUNDANT NOTIFICATIONS");
                    // The event 3000 handler is attached before the entity is registered with the
                    // notifier service.
                    RegisterNonRedundantNotification(internalReconfiguratorEntity,
                                                     OnComponentLocationChanged,
                                                     3000, null);

                    internalReconfiguratorEntity.RegisterEntity(LocationStorage.NotifierService, Entity.DefaultTimeout);

                    Tracer?.WriteAll(Level.debug, "ENTITY ID:", internalReconfiguratorEntity.GetEntityID().ID);

                    internalReconfiguratorEntity.OnEntityRegistered += LocationStorageReconfiguratorNonRedundantEntity_OnEntityRegistered;
                }
            }
            catch ( Exception ex ) {
                HostingHelper.SetInstanceContext(hostingDomain);

                Tracer?.WriteAll(Level.error, ">> ", "LocationStorageReconfiguratorNotifier", "::", "RegisterForNonRedundantNotifications", " + Ex:", ex);

                Tracer?.WriteAll(Level.debug, ">> ", "LocationStorageReconfiguratorNotifier", "::", "RegisterForNonRedundantNotifications", " + SET RETRY TIMER");

                // A failed attempt replaces any pending timer with a new one-shot timer. Because
                // the retry calls this same method, each failure schedules the next attempt 15
                // seconds later, until one succeeds.
                CleanLocationStorageReconfiguratorNonRedundantRetryTimer();

                LocationStorageReconfiguratorNonRedundantRetryTimer = new Timer(LocationStorageReconfiguratorNonRedundantRetryTimerCB, new AsyncState(), 15000, Timeout.Infinite);

                return false;
            }

            return true;
        }

        /// <summary>
        /// A confirmed registration cancels any pending retry.
        /// </summary>
        protected void LocationStorageReconfiguratorNonRedundantEntity_OnEntityRegistered(object sender, EventArgs e)
        {
            CleanLocationStorageReconfiguratorNonRedundantRetryTimer();
        }

        protected void CleanLocationStorageReconfiguratorNonRedundantRetryTimer()
        {
            if ( LocationStorageReconfiguratorNonRedundantRetryTimer != null ) {
                // The timer is stopped with Change before Dispose, so no further callback is
                // scheduled.
                LocationStorageReconfiguratorNonRedundantRetryTimer.Change(Timeout.Infinite, Timeout.Infinite);
                LocationStorageReconfiguratorNonRedundantRetryTimer.Dispose();
                LocationStorageReconfiguratorNonRedundantRetryTimer = null;
            }
        }
        protected void LocationStorageReconfiguratorNonRedundantRetryTimerCB( object state )
        {
            try {
                ((AsyncState)state).SetInstance();

                Tracer?.WriteAll(Level.debug, ">> ", "LocationStorageReconfiguratorNotifier", "::", "LocationStorageReconfiguratorNonRedundantRetryTimerCB", " + RETRY REGISTER");

                if ( RegisterForNonRedundantNotifications() ) {
                    CleanLocationStorageReconfiguratorNonRedundantRetryTimer();
                }
            }
            catch ( Exception eex ) {
                Tracer?.WriteAll(Level.error, "<< ", "LocationStorageReconfiguratorNotifier", "::", "LocationStorageReconfiguratorNonRedundantRetryTimerCB", " + Ex:", eex);
            }
        }

        protected Timer LocationStorageReconfiguratorNonRedundantRetryTimer { get; set; }

        protected void OnComponentLocationChanged( object sender, NotifierServiceEventArgs e )
        {
            // The cast throws InvalidCastException if an event value does not implement
            // IComponentLocationEventValue.
            IComponentLocationEventValue changedLocationEventValue = (IComponentLocationEventValue)e.EventValue;

            Tracer?.WriteAll(Level.debug, ">> ", "OnComponentLocationChanged", " ", "EventType", ":", changedLocationEventValue.EventType);

            Reconfigure(changedLocationEventValue);
        }

        protected void OnRecoveredSocketHandler( EntityType entityType )
        {
            Tracer?.WriteAll(Level.debug, ">> ", "OnRecoveredSocketHandler", " (", "LocationStorageReconfiguratorNotifier", "):",
                            entityType.ToString());

            // Only the recovery of a notifier process socket matters here. If no entity exists
            // yet, nothing is done and the retry timer is left to register.
            if ( entityType == EntityType.NotifierProcess || entityType == EntityType.NotifierProcessInternal ) {
                HostingHelper.SetSystemContext();

                Tracer?.WriteAll(Level.trace, "Recovering system context (", "LocationStorageReconfiguratorNotifier", ")");

                if ( internalReconfiguratorEntity != null ) {
                    // Registers again only when the notifier service no longer knows this entity's
                    // ID.
                    if ( !LocationStorage.NotifierService.CheckRegistration(internalReconfiguratorEntity.GetEntityID()) ) {
                        RegisterForNonRedundantNotifications();
                    }
                }
            }
        }

        /// <summary>
        /// Cleanup errors are swallowed so that base.Dispose always runs. On the finalizer path
        /// nothing is unregistered, and the static event subscription remains.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            try {
                if ( disposing )
                {
                    try {
                        OneSocket.OneSocket.RecoveredHandler -= OnRecoveredSocketHandler;
                        CleanLocationStorageReconfiguratorNonRedundantRetryTimer();
                        UnRegisterForNonRedundantNotifications(true);
                    }
                    catch { }
                }
            }
            finally {
                base.Dispose(disposing);
            }
        }
    }
}
