/*
 * Subscribes an object to the notifier service and keeps that subscription alive. Handlers collect
 * in a locked list, and each Register call sends a copy of it. The identity the notifier returns
 * replaces a placeholder EntityID whose ID is -1. With a positive lifetime, a timer fires every
 * half lifetime. Each tick checks the registration, extends it, or registers again if the notifier
 * has lost it. UnregisterEntity and Dispose stop the timer. The class also lists the trace files
 * in the TraceClient's Logs folder and uploads them on request.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Dortarix.QuareVex.General.Remoting;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General
{
    /// <summary>
    /// A subscriber of the notifier service. Handlers are added first, then RegisterEntity hands
    /// them to the notifier, which answers with the entity's identity. A registration with a
    /// lifetime is kept alive on a timer and made again if the notifier has lost it, which raises
    /// OnEntityRegistered once more.
    /// </summary>
    [Serializable]
    public class Entity : IEntity, IDisposable
    {
        /// <summary>
        /// Lifetime of a registration made without one.
        /// </summary>
        public static readonly TimeSpan DefaultTimeout = TimeSpan.FromMinutes(5);

        /// <summary>
        /// NonSerialized fields come back null after deserialization, and tracer is checked for
        /// null before each use.
        /// </summary>
        [NonSerialized]
        private readonly TraceClientBase tracer;

        private readonly SubscriberType subscriberType;

        private readonly List<NotifierServiceEventHandlerContext> handlers = new List<NotifierServiceEventHandlerContext>();

        /// <summary>
        /// Stays null until first read. GetEntityID then fills it with a -1 placeholder, which
        /// Register replaces with the notifier's answer.
        /// </summary>
        private EntityID entityID;

        [NonSerialized]
        private INotifierService notifierService;

        [NonSerialized]
        private Timer keepAliveTimer;

        private TimeSpan lifetime;

        private bool receiveInOrderEvents;

        public event EventHandler OnEntityRegistered;

        public Entity(SubscriberType subscriberType, TraceClientBase tracer)
        {
            this.subscriberType = subscriberType;
            this.tracer = tracer;
        }

        public virtual string GetName()
        {
            return GetType().Name;
        }

        public long GetID()
        {
            return GetEntityID().ID;
        }

        public SubscriberType GetSubscriberType()
        {
            return subscriberType;
        }

        public EntityID GetEntityID()
        {
            if (entityID == null)
            {
                entityID = new EntityID(-1, GetName(), subscriberType);
            }
            return entityID;
        }

        /// <summary>
        /// Answers that the entity is alive by returning.
        /// </summary>
        public void Ping(IEntity agentEntity)
        {
        }

        /// <summary>
        /// The trace files of the entity's TraceClient, newest first.
        /// </summary>
        public LogFile[] GetLogs(IEntity agentEntity)
        {
            // LogFiles already sorts newest first. With no TraceClient or no folder, the array is
            // empty.
            return LogFiles().Select(f => new LogFile(f.Name, f.LastWriteTime, f.Length)).ToArray();
        }

        /// <summary>
        /// Sends the contents of the named trace files, by name, through cb.
        /// </summary>
        public void UploadLogs(IEntity agentEntity, LogFile[] logs, RemoteCallBackHandler cb)
        {
            var result = new UploadResult();
            try
            {
                // Names are matched exactly and case-sensitively against files in the Logs folder.
                // Unknown names are skipped, and a name asked for twice yields one entry. A null
                // logs array ends up in result.Exception.
                var wanted = new HashSet<string>(logs.Select(l => l.FileName));
                result.Files = LogFiles().Where(f => wanted.Contains(f.Name)).ToDictionary(f => f.Name, f => ReadShared(f.FullName));
            }
            catch (Exception e)
            {
                result.Exception = e;
            }
            // The callback runs whether or not reading failed. On failure, Files stays null and
            // Exception holds the error.
            cb.CallBackFunction(this, null, result, true);
        }

        private IEnumerable<FileInfo> LogFiles()
        {
            var traceClient = tracer as Trace.TraceClient;
            // A null FilePath gives the relative folder Logs, resolved against the current
            // directory.
            string folder = traceClient == null || traceClient.Parameters == null ? null : Path.Combine(traceClient.Parameters.FilePath ?? string.Empty, "Logs");
            if (folder == null || !Directory.Exists(folder))
            {
                return Enumerable.Empty<FileInfo>();
            }
            return new DirectoryInfo(folder).GetFiles().OrderByDescending(f => f.LastWriteTime);
        }

        private static byte[] ReadShared(string path)
        {
            // FileShare.ReadWrite allows reading a file that another stream still has open for
            // writing.
            using (var stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (var memory = new MemoryStream())
            {
                stream.CopyTo(memory);
                return memory.ToArray();
            }
        }

        [Serializable]
        private class UploadResult : ICallBackResult
        {
            public Dictionary<string, byte[]> Files;

            public Exception Exception { get; set; }

            public object Value
            {
                get { return Files; }
            }
        }

        public void AddNotifierServiceEventHandler(RemoteCallBackHandler cbh, int eventType, string eventContext)
        {
            lock (handlers)
            {
                // A handler added after registering reaches the notifier only at the next
                // Register. That happens on a later RegisterEntity call or when the keep-alive
                // registers again.
                handlers.Add(new NotifierServiceEventHandlerContext(cbh, eventContext, eventType));
            }
        }

        public void AddNotifierServiceEventHandler(RemoteCallBackHandler cbh, int eventType)
        {
            AddNotifierServiceEventHandler(cbh, eventType, null);
        }

        public void RegisterEntity(INotifierService notifierService)
        {
            RegisterEntity(notifierService, DefaultTimeout);
        }

        public void RegisterEntity(INotifierService notifierService, TimeSpan regTimeOut)
        {
            RegisterEntity(notifierService, regTimeOut, false);
        }

        /// <summary>
        /// Registers the handlers added so far. receiveInOrderEvents asks the notifier to deliver
        /// each sequence's events in order.
        /// </summary>
        public void RegisterEntity(INotifierService notifierService, TimeSpan regTimeOut, bool receiveInOrderEvents)
        {
            this.notifierService = notifierService;
            this.lifetime = regTimeOut;
            this.receiveInOrderEvents = receiveInOrderEvents;
            Register();
            if (regTimeOut > TimeSpan.Zero)
            {
                // With the five-minute default the period is 2.5 minutes. The first check also
                // comes one period after registering.
                TimeSpan period = TimeSpan.FromTicks(regTimeOut.Ticks / 2);
                // Stopping any earlier timer means that calling RegisterEntity again leaves one
                // timer, not two.
                StopKeepAlive();
                keepAliveTimer = new Timer(KeepAlive, null, period, period);
            }
        }

        private void Register()
        {
            List<NotifierServiceEventHandlerContext> contexts;
            lock (handlers)
            {
                // The list is copied under the lock. The remote call then runs without holding the
                // lock, and later adds cannot change what is sent.
                contexts = new List<NotifierServiceEventHandlerContext>(handlers);
            }
            // A positive lifetime selects the overload with lifetime and ordering. Otherwise
            // receiveInOrderEvents is not sent.
            EntityID registered = lifetime > TimeSpan.Zero
                ? notifierService.RegisterEntity(GetEntityID(), lifetime, contexts, receiveInOrderEvents)
                : notifierService.RegisterEntity(GetEntityID(), contexts);
            // A null answer keeps the current identity, which on a first registration is the -1
            // placeholder.
            if (registered != null)
            {
                entityID = registered;
            }
            if (tracer != null)
            {
                tracer.WriteAll(Level.Verbose, "Entity ", GetName(), " registered as ", GetEntityID().ID);
            }
            // Copying the handler to a local keeps an unsubscribe between the check and the call
            // from leaving it null.
            EventHandler registeredHandler = OnEntityRegistered;
            if (registeredHandler != null)
            {
                registeredHandler(this, EventArgs.Empty);
            }
        }

        private void KeepAlive(object state)
        {
            // The service is read once, because UnregisterEntity may clear the field while a tick
            // runs. A tick that starts after the field is cleared returns at once.
            INotifierService service = notifierService;
            if (service == null)
            {
                return;
            }
            try
            {
                if (service.CheckRegistration(GetEntityID()))
                {
                    service.KeepAliveRegistration(GetEntityID(), lifetime);
                }
                else
                {
                    Register();
                }
            }
            catch (Exception e)
            {
                // The error is traced and swallowed so it does not escape the timer callback. The
                // next tick tries again.
                if (tracer != null)
                {
                    tracer.WriteAll(Level.Warning, "Entity ", GetName(), " keep-alive failed: ", e.Message);
                }
            }
        }

        private void StopKeepAlive()
        {
            Timer timer = keepAliveTimer;
            keepAliveTimer = null;
            if (timer != null)
            {
                timer.Dispose();
            }
        }

        public void UnregisterEntity(INotifierService notifierService, bool asynch = true)
        {
            StopKeepAlive();
            // Clearing the field makes later ticks return without registering again.
            this.notifierService = null;
            if (asynch)
            {
                notifierService.UnRegisterEntity(GetEntityID());
            }
            else
            {
                notifierService.UnRegisterEntitySynch(GetEntityID());
            }
        }

        /// <summary>
        /// Stops the keep-alive and disposes each handler context. It does not unregister from the
        /// notifier.
        /// </summary>
        public virtual void Dispose()
        {
            StopKeepAlive();
            lock (handlers)
            {
                foreach (NotifierServiceEventHandlerContext context in handlers)
                {
                    context.Dispose();
                }
                handlers.Clear();
            }
        }
    }
}
