/*
 * Holds serializable data carriers shared across the system: queue counters, storage locations,
 * entity identities, router and timer state, and notifier events. The notifier event arguments
 * carry the most logic. At construction they serialize the event value to bytes with
 * BinaryFormatter and also cache the live object. A local reader gets the original instance. After
 * the arguments themselves have been serialized and read back, the cache is empty and the value is
 * rebuilt from the bytes on first read. GetBytes and GetInstance turn a whole event into bytes and
 * back. GeneralLocalObjects exposes process-wide static service references that start as null
 * until assigned.
 */
namespace Dortarix.QuareVex.General
{
    using System;
    using System.Data;
    using System.Runtime.Serialization;
    using System.Diagnostics.CodeAnalysis;
    using System.IO;
    using System.Text;
    using System.Runtime.Remoting;
    using System.Runtime.Serialization.Formatters.Binary;
    using Dortarix.Tools;
    using Dortarix.QuareVex.General.Serialization;
    using Dortarix.QuareVex.General.Remoting;
    using System.Runtime.Remoting.Channels;

    /// <summary>
    /// Plain counters of query states held in public fields; the parameterless constructor leaves
    /// every count at zero.
    /// </summary>
    [Serializable]
    public class QueryCacheResult
    {
        public int done;
        public int executing;
        public int discarded;
        public int failed;
        public int waiting;
        public int paused;

        public QueryCacheResult() { }
        public QueryCacheResult(int done, int executing, int discarded, int failed, int waiting, int paused)
        {
            this.done = done;
            this.executing = executing;
            this.discarded = discarded;
            this.failed = failed;
            this.waiting = waiting;
            this.paused = paused;
        }
    }

    /// <summary>
    /// Wraps one DateTime in a reference type; the public field can be written directly, while Date
    /// only reads it, and the parameterless constructor leaves it at DateTime.MinValue.
    /// </summary>
    [Serializable]
    public class DateTimeObject
    {
        public DateTime date;

        public DateTime Date
        {
            get { return this.date; }
        }

        public DateTimeObject()
        {
        }

        public DateTimeObject(DateTime date) 
        {
            this.date = date;
        }
    }

    [Serializable]
    public class RequestIDResult
    {
        public int ContactsAffected;
        public bool Completed;
        public string ExceptionMsg;
    }

    /// <summary>
    /// Static slots shared by the whole process; the public service references start as null, so
    /// callers must check them or assign them before use.
    /// </summary>
    public class GeneralLocalObjects
    {
        protected internal static object _MailControl;
        protected internal static object _ListManagement;
        protected internal static object _LoggingService;
        protected internal static object _RouterService;

        public static IServerManager ServerManager = null;
        public static IRouterService RouterService = null;
        public static Dortarix.QuareVex.General.Statistics.IStatisticsService StatisticsService = null;
        public static IScriptEngine ScriptEngine = null;
    }

    //--------------------------------------------------------------------
    // Storages
    //--------------------------------------------------------------------
    #region Storage

    [Serializable]
    public class StoragePath : ISerializable
    {
        /// <summary>
        /// Full constructor; mustUsePublicPath is stored as UsePublicPath.
        /// </summary>
        public StoragePath(int id, string privatePath, string publicPath, bool mustUsePublicPath, int storageSiteID, bool localStorage, bool remoteStorage)
        {
            ID = id;
            PrivatePath = privatePath;
            PublicPath = publicPath;
            UsePublicPath = mustUsePublicPath;
            StorageSiteID = storageSiteID;
            LocalStorage = localStorage;
            RemoteStorage = remoteStorage;
        }

        /// <summary>
        /// Short form: public path not forced, storage site -1, and both storage flags false.
        /// </summary>
        public StoragePath(int id, string privatePath, string publicPath)
            : this(id, privatePath, publicPath, false, -1, false, false)
        {
        }

        /// <summary>
        /// Deserialization constructor paired with GetObjectData. Values are read by key, so
        /// reading them in a different order is harmless. A key renamed on one side only makes
        /// GetInt32 or GetString throw.
        /// </summary>
        public StoragePath(SerializationInfo info, StreamingContext context)
        {
            ID = info.GetInt32("ID");
            PrivatePath = info.GetString("PrivatePath");
            PublicPath = info.GetString("PublicPath");
            StorageSiteID = info.GetInt32("StorageSiteID");
            LocalStorage = info.GetBoolean("LocalStorage");
            RemoteStorage = info.GetBoolean("RemoteStorage");
            UsePublicPath = info.GetBoolean("UsePublicPath");
        }

        public int ID { get; private set; }

        public string PrivatePath { get; private set; }
        public string PublicPath { get; private set; }

        public bool LocalStorage { get; private set; }
        public bool RemoteStorage { get; private set; }

        public bool UsePublicPath { get; private set; }

        public int StorageSiteID { get; private set; }

        /// <summary>
        /// Copies only the two paths from storage; ID, site and flags keep their current values,
        /// and a null storage throws NullReferenceException.
        /// </summary>
        public void ReplaceWith(StoragePath storage)
        {
            this.PrivatePath = storage.PrivatePath;
            this.PublicPath = storage.PublicPath;
        }


        public override string ToString()
        {
            return "ID:" + ID + " PrivatePath:" + PrivatePath + " PublicPath:" + PublicPath + " LocalStorage:" + LocalStorage.ToString()
                + " RemoteStorage:" + RemoteStorage.ToString() + " StorageSiteID:" + StorageSiteID.ToString() + " UsePublicPath:" + UsePublicPath.ToString();
        }


        #region ISerializable Members

        /// <summary>
        /// Writes every property under its own key; the keys must match those read by the
        /// deserialization constructor.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("ID", ID);
            info.AddValue("PrivatePath", PrivatePath);
            info.AddValue("PublicPath", PublicPath);
            info.AddValue("LocalStorage", LocalStorage);
            info.AddValue("RemoteStorage", RemoteStorage);
            info.AddValue("UsePublicPath", UsePublicPath);
            info.AddValue("StorageSiteID", StorageSiteID);
        }

        #endregion
    }
    #endregion

    #region NotifierService
    /// <summary>
    /// The event value is held as bytes, so these arguments can be serialized and read back without
    /// the value's type until EventValue is read.
    /// </summary>
    [Serializable]
    public class NotifierServiceEventArgs
    {
        /// <summary>
        /// Single-context form: a non-null context becomes a one-element array, and null stays
        /// null.
        /// </summary>
        public NotifierServiceEventArgs(int eventType, object eventValue, string eventContext, Sequencer serializerContext)
            : this(eventType, eventValue, eventContext != null ? new string[] { eventContext } : null, serializerContext)
        { }

        public NotifierServiceEventArgs(int eventType, object eventValue, string[] eventContext, Sequencer serializerContext)
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            // Stamped in local time at construction; TripTime later measures from this value.
            _SentTime = DateTime.Now;

            this.eventType = eventType;
            // A null value leaves the byte field null, so EventValue returns null on both sides.
            if (eventValue != null)
            {
                System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                // TypesWhenNeeded and simple assembly names keep the bytes shorter and omit
                // assembly version details from them.
                formatter.TypeFormat = System.Runtime.Serialization.Formatters.FormatterTypeStyle.TypesWhenNeeded;
                formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
                // Throws if the value's type is not serializable, so construction fails for such
                // values.
                formatter.Serialize(ms, eventValue);
                // ToArray still works on a closed MemoryStream, so closing before reading the
                // bytes is harmless.
                ms.Close();
                this.eventValue = ms.ToArray();

                // Caching the live object lets a local reader get the same instance without
                // deserializing.
                eventValueRealObj = eventValue;
            }
            this.eventContext = eventContext;

            // Without a sequencer, both sequence fields are set to -1.
            if (serializerContext == null)
            {
                this.sequenceNumber = -1;
                this.sequenceID = -1;
            }
            else
            {
                this.sequenceNumber = serializerContext.Number;
                this.sequenceID = serializerContext.ID;
            }
        }

        public NotifierServiceEventArgs(int eventType, object eventValue, string eventContext)
            : this(eventType, eventValue, eventContext != null ? new string[] { eventContext } : null)
        { }

        public NotifierServiceEventArgs(int eventType, object eventValue, string[] eventContext)
            : this(eventType, eventValue, eventContext, null)
        {
        }

        /// <summary>
        /// The casts select the string/Sequencer overload, since a bare null would be ambiguous
        /// between the string and string[] forms.
        /// </summary>
        public NotifierServiceEventArgs(int eventType, object eventValue)
            : this(eventType, eventValue, (string)null, (Sequencer)null)
        {
        }

        private DateTime _SentTime;
        public DateTime SentTime
        {
            get { return _SentTime; }
            set { _SentTime = value; }
        }



        /// <summary>
        /// Plain settable timestamps; nothing in this class sets them.
        /// </summary>
        public DateTime NSArriveTime { get; set; }
        public DateTime NSLeaveTime { get; set; }

        private readonly string[] eventContext;
        private readonly int eventType;
        private readonly byte[] eventValue;
        private readonly int sequenceID;
        private readonly int sequenceNumber;
        /// <summary>
        /// Not serialized, so after these arguments are serialized and read back this is null and
        /// EventValue rebuilds it from the bytes.
        /// </summary>
        [NonSerialized]
        private object eventValueRealObj;

        public int EventType
        {
            get
            {
                return this.eventType;
            }
        }

        /// <summary>
        /// Returns the cached object if present. Otherwise it deserializes the bytes once and
        /// caches the result, so later reads return the same instance. Null and empty byte arrays
        /// both yield null.
        /// </summary>
        public object EventValue
        {
            get
            {
                if (eventValueRealObj != null)
                {
                    return eventValueRealObj;
                }

                if (eventValue != null)
                {
                    if (eventValue.Length != 0)
                    {
                        // Read-only stream over the stored bytes.
                        System.IO.MemoryStream ms = new System.IO.MemoryStream(eventValue, false);
                        System.Runtime.Serialization.IFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                        eventValueRealObj = formatter.Deserialize(ms);
                        ms.Close();
                        return eventValueRealObj;
                    }
                    else
                        return null;
                }

                return null;
            }
        }

        public string[] EventContext
        {
            get
            {
                return this.eventContext;
            }
        }

        public int SequenceNumber
        {
            get
            {
                return this.sequenceNumber;
            }
        }

        public int SequenceID
        {
            get
            {
                return this.sequenceID;
            }
        }


        /// <summary>
        /// Elapsed time since SentTime by the local clock; between machines it includes any clock
        /// difference, and the result grows with each read.
        /// </summary>
        public TimeSpan TripTime
        {
            get
            {
                return DateTime.Now.Subtract(_SentTime);
            }
        }

        /// <summary>
        /// Serializes the whole arguments object, but the cached live value is skipped, so only its
        /// bytes travel. The output is the input GetInstance expects.
        /// </summary>
        public byte[] GetBytes()
        {
            System.IO.MemoryStream ms = new System.IO.MemoryStream();

            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            formatter.TypeFormat = System.Runtime.Serialization.Formatters.FormatterTypeStyle.TypesWhenNeeded;
            formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;

            formatter.Serialize(ms, this);
            ms.Close();

            return ms.ToArray();
        }

        public override string ToString()
        {
            // For example, type 3, sequence ID 7 and number 12 give "   EVT:3 SEQ:7 SN:12
            // TripTime:..." with three leading spaces.
            return String.Format("{0} EVT:{1} SEQ:{2} SN:{3} TripTime:{4}", "  ", eventType, sequenceID, sequenceNumber, this.TripTime.TotalMilliseconds);
        }

        /// <summary>
        /// Null or empty input gives null; otherwise the bytes are deserialized and cast, which
        /// throws InvalidCastException if they hold another type.
        /// </summary>
        public static NotifierServiceEventArgs GetInstance(byte[] binary)
        {
            if (binary == null)
            {
                return null;
            }
            else if (binary.Length != 0)
            {
                System.IO.MemoryStream ms = new System.IO.MemoryStream(binary, false);
                System.Runtime.Serialization.IFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                object instance = formatter.Deserialize(ms);
                ms.Close();
                return (NotifierServiceEventArgs)instance;
            }
            else
                return null;
        }
    }

    /// <summary>
    /// Couples a callback handler with the event context and type it was registered for; disposing
    /// the context disposes the handler too.
    /// </summary>
    [Serializable]
    public class NotifierServiceEventHandlerContext : IDisposable
    {
        public NotifierServiceEventHandlerContext(Remoting.RemoteCallBackHandler eventHandler, string eventContext, int eventType)
        {
            this.eventHandler = eventHandler;
            this.eventContext = eventContext;
            this.eventType = eventType;
        }

        #region Propriedades publicas
        private readonly string eventContext;

        private readonly Remoting.RemoteCallBackHandler eventHandler;

        private readonly int eventType;

        public Remoting.RemoteCallBackHandler EventHandler
        {
            get
            {
                return this.eventHandler;
            }
        }

        public string EventContext
        {
            get
            {
                return this.eventContext;
            }
        }

        public int EventType
        {
            get
            {
                return this.eventType;
            }
        }

        #endregion

        #region Dispose
        /// <summary>
        /// A null handler is skipped; each call forwards Dispose to the handler again.
        /// </summary>
        public void Dispose()
        {
            if (this.eventHandler != null)
            {
                this.eventHandler.Dispose();
            }
        }

        #endregion
    }
    #endregion

    #region Sequenciador
    /// <summary>
    /// Values are milliseconds held as long; for example 12*60*60*1000 = 43,200,000.
    /// </summary>
    public class SequencializerConstants
    {
        public const long GarbageCollectorPeriod = 12 * 60 * 60 * 1000; // 12 horas
        public const long MaxWaitingTimeAfterBreak = 2 * 1000; // 2 segundos
        public const long MaxWaitingTimeForSequence = 2 * 1000; // 2 segundos
    }
    #endregion

    #region NotifierService
    /// <summary>
    /// Adapts a delegate into a remotable object: a caller invokes one of the Locally methods,
    /// which forwards to the handler attached at construction. Each constructor attaches only one
    /// event, so the other method returns without effect unless a handler is added later.
    /// </summary>
    public class NotifierServiceEventWrapper : OneSocket.OneSocketRemoteObject
    {

        #region Constructors

        public NotifierServiceEventWrapper(NotifierServiceEventHandler handler)
        {
            this.NotificationArrivedLocally += handler;
        }

        public NotifierServiceEventWrapper(NotifierServiceEventStackedHandler handler)
        {
            this.StackedNotificationArrivedLocally += handler;
        }

        #endregion

        #region NotifierServiceEvents Members

        public event NotifierServiceEventHandler NotificationArrivedLocally;

        public event NotifierServiceEventStackedHandler StackedNotificationArrivedLocally;

        #endregion

        #region Local Event Handlers

        public void LocallyHandleNotificationArrived(Object sender, NotifierServiceEventArgs e)
        {
            // Returns without effect when no handler is attached.
            if (NotificationArrivedLocally == null) return;
            NotificationArrivedLocally(sender, e);
        }

        public void LocallyStackedNotificationArrived(object sender, object state, NotifierServiceEventArgs e, Remoting.RemoteCallBackHandler stack)
        {
            if (StackedNotificationArrivedLocally == null) return;
            StackedNotificationArrivedLocally(sender, state, e, stack);
        }
        #endregion
    }
    #endregion

    #region NotifierService Exception
    /// <summary>
    /// Remoting exception for notifier failures; the SerializationInfo constructor lets it be
    /// rebuilt after crossing a remoting boundary.
    /// </summary>
    [Serializable]
    public class NotifierServiceException : RemotingException
    {
        public NotifierServiceException()
        {
        }

        public NotifierServiceException(string message)
            : base(message)
        {
        }

        public NotifierServiceException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        public NotifierServiceException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }

    #endregion

    /// <summary>
    /// Representa IDENTIFICADOR de uma entidade em qualquer sistema Dortarix
    /// </summary>
    [Serializable]
    public class EntityID
    {
        /// <summary>
        /// This form keeps the name "DefaultEntity" and type NonRedundantObjectRef from the field
        /// initializers.
        /// </summary>
        public EntityID(long id)
        {
            this.id = id;
        }

        public EntityID(long id, string name, SubscriberType type)
        {
            this.id = id;
            this.name = name;
            this.type = type;
        }

        /// <summary>
        /// The initializer's -1 is overwritten by both constructors.
        /// </summary>
        private long id = -1;
        public long ID { get { return id; } }

        private readonly string name = "DefaultEntity";
        public string Name { get { return name; } }

        private readonly SubscriberType type = SubscriberType.NonRedundantObjectRef;
        public SubscriberType Type { get { return type; } }

        /// <summary>
        /// Only positive IDs count, so 0 and -1 both give false.
        /// </summary>
        public bool hasIdentity { get { return id > 0; } }

        /// <summary>
        /// Changes the ID after construction; name and type stay fixed.
        /// </summary>
        public void SetIdentity(long identity)
        {
            this.id = identity;
        }
    }

    /// <summary>
    /// Marker attribute with no data; with no AttributeUsage given, it can be placed on any target.
    /// </summary>
    public sealed class SequencerAttribute : Attribute
    {
        public SequencerAttribute()
        {
        }
    }

    #region Router

    /// <summary>
    /// Settable IDs for a router delivery: service, agent and session with their sites, each
    /// defaulting to 0.
    /// </summary>
    [Serializable]
    public class RouterDeliverCB
    {
        public int ServiceID { get; set; }
        public int AgentID { get; set; }
        public int AgentSiteID { get; set; }
        public int SessionID { get; set; }
        public int SessionSiteID { get; set; }
    }

    #endregion

    /// <summary>
    /// Agent, session and lock time carried as timer state, defaulting to 0, 0 and
    /// DateTime.MinValue.
    /// </summary>
    [Serializable]
    public class TimerState
    {
        public int AgentID { get; set; }
        public int SessionID { get; set; }
        public DateTime LockDate { get; set; }
    }
}
