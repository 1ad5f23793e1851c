/*
 * Routes outgoing OneSocket calls to per-component sender groups or to registered two-way
 * connections, and pairs each request ID with its response. Configuration fills a static table
 * keyed by IP version and destination component; the Connect overloads resolve a sender from a
 * connection ID, an endpoint or a component, and fall back to the preferred IP version. Sync
 * requests park on an AutoResetEvent until SetResponse delivers the reply, while async requests
 * register a callback plus a one-shot timer, and whichever of response or timeout arrives first
 * fires it. The remaining classes are the serializable envelopes for pings, requests, responses
 * and debug commands.
 */
using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading;

namespace Dortarix.QuareVex.General.OneSocket
{
    public class OneSocketSender
    {
        /// <summary>
        /// Both IP-version entries exist from the start, so GlobalSenders[version] can be indexed
        /// for IPv4 or IPv6 without a missing-key check; the inner dictionaries are guarded by
        /// locking this outer object.
        /// </summary>
        private static Dictionary<IPVersion, Dictionary<EntityType, AbsOneSocketServerGroupSender>> GlobalSenders =
            new Dictionary<IPVersion, Dictionary<EntityType, AbsOneSocketServerGroupSender>>() { { IPVersion.IPv4, new Dictionary<EntityType, AbsOneSocketServerGroupSender>() }, { IPVersion.IPv6, new Dictionary<EntityType, AbsOneSocketServerGroupSender>() } };
        /// <summary>
        /// Holds the reply for each pending sync request; a key with a null value means the request
        /// is registered but unanswered. This dictionary, SpecialSyncResetEvent and
        /// SpecialRequestID are all guarded by locking this object.
        /// </summary>
        private static Dictionary<int, OneSocketResponseInfo> SpecialSyncResult = new Dictionary<int, OneSocketResponseInfo>();
        private static Dictionary<int, AutoResetEvent> SpecialSyncResetEvent = new Dictionary<int, AutoResetEvent>();
        /// <summary>
        /// Pending async callbacks by request ID, guarded by their own lock; an entry is removed by
        /// the first of response or timeout to reach FireCallBack.
        /// </summary>
        private static Dictionary<int, AsyncCallbackInfo> AsyncCallbacks = new Dictionary<int, AsyncCallbackInfo>();
        /// <summary>
        /// Shared ID counter for sync and async requests alike, so the two kinds never share an ID
        /// until it wraps.
        /// </summary>
        private static int SpecialRequestID = 0;
        
        /// <summary>
        /// Sender for each connection ID of a two-way socket; a later registration under the same
        /// ID replaces the earlier one.
        /// </summary>
        private static Dictionary<string, OneSocketServerSender> TwoWayConnections = new Dictionary<string, OneSocketServerSender>();

        public static OneSocket.FireAndForgetDelegate FireAndForget;

        public static bool DedicatedThread = true;

        /// <summary>
        /// Returns the in-process object for components that can be called locally, or null for any
        /// other component type, which then goes over the network.
        /// </summary>
        public static object GetComponentShortcut(EntityType component)
        {
            switch (component)
            {
                case EntityType.QuareVexSM: return GeneralLocalObjects.ServerManager;
                case EntityType.QuareVexRouter: return GeneralLocalObjects.RouterService;
                case EntityType.QuareVexStatistics: return GeneralLocalObjects.StatisticsService;
                case EntityType.QuareVexListManagement: return GeneralLocalObjects._ListManagement;
                case EntityType.QuareVexMail: return GeneralLocalObjects._MailControl;
                case EntityType.QuareVexScriptEngine: return GeneralLocalObjects.ScriptEngine;

                default: return null;
            }
        }
        
        public static void Init(IPVersion version, bool twoWaySocket, EntityType destination, IPEndPoint[] iPEndPoint, OneSocket.FireAndForgetDelegate fireAndForget, string connectionIdentifier)
        {
            // Must be assigned before UpdateConfiguration, because the shortcut and two-way
            // listener senders built there receive FireAndForget in their constructors.
            FireAndForget = fireAndForget;
            UpdateConfiguration(version, twoWaySocket, destination, iPEndPoint, connectionIdentifier);
        }

        public static void Init(IPVersion version, OneSocket.FireAndForgetDelegate fireAndForget, EntityType to, params IPEndPoint[] endPoints)
        {
            // One-way setup without a connection identifier.
            Init(version, false, to, endPoints, fireAndForget, null);
        }

        public static void UpdateConfiguration(IPVersion version, bool twoWaySocket, EntityType destination, IPEndPoint[] iPEndPoint, string connectionIdentifier)
        {
            lock (GlobalSenders)
            {
                // Every configured port is added to the reserved set, even when the destination
                // already has a group and only its endpoints change.
                foreach (IPEndPoint i in iPEndPoint)
                {
                    OneSocket.ReservedPorts.Add(i.Port);
                }

                // The first configuration of a destination picks its sender kind; later calls only
                // update endpoints, so a change from one-way to two-way is passed to
                // UpdateEndPoints rather than building a new group.
                if (!GlobalSenders[version].TryGetValue(destination, out AbsOneSocketServerGroupSender groupSender))
                {
                    object componentShortcut = GetComponentShortcut(destination);
                    if (componentShortcut != null) // to add shortcuts
                    {
                        // A locally hosted component is wrapped as a shortcut, which also keeps a
                        // network group sender for the same endpoints.
                        groupSender = new OneSocketShortcut(componentShortcut, FireAndForget, new OneSocketServerGroupSender(destination, iPEndPoint));
                    }
                    else if (twoWaySocket)
                    {
                        groupSender = new OneSocketServerGroupSenderListener(connectionIdentifier, FireAndForget, destination, iPEndPoint);
                    }
                    else
                    {
                        groupSender = new OneSocketServerGroupSender(destination, iPEndPoint);
                    }

                    if (!GlobalSenders[version].ContainsKey(destination))
                    {
                        GlobalSenders[version].Add(destination, groupSender);
                    }
                }
                else
                {
                    groupSender.UpdateEndPoints(iPEndPoint, twoWaySocket);
                }
            }
        }

        internal static void Terminate()
        {
            // Group senders are terminated before the dictionaries are cleared, so each gets its
            // Terminate call exactly once per shutdown.
            if (GlobalSenders.ContainsKey(IPVersion.IPv4))
            {
                foreach (AbsOneSocketServerGroupSender value in GlobalSenders[IPVersion.IPv4].Values)
                {
                    value.Terminate();
                }
                GlobalSenders[IPVersion.IPv4].Clear();
            }

            if (GlobalSenders.ContainsKey(IPVersion.IPv6))
            {
                foreach (AbsOneSocketServerGroupSender value in GlobalSenders[IPVersion.IPv6].Values)
                {
                    value.Terminate();
                }
                GlobalSenders[IPVersion.IPv6].Clear();
            }

            List<OneSocketServerSender> senders;
            lock (TwoWayConnections)
            {
                // Senders are copied under the lock and disposed after it is released, so disposal
                // does not run while TwoWayConnections is held.
                senders = new List<OneSocketServerSender>(TwoWayConnections.Values);
            }
            foreach (OneSocketServerSender oneSocketServerSender in senders)
            {
                oneSocketServerSender.Dispose();
            }

            // Make awaiting special sync requests fail
            List<int> requests;
            // Only registered sync requests are failed here; pending async callbacks are left to
            // their timers.
            lock (SpecialSyncResult)
            {
                requests = new List<int>(SpecialSyncResetEvent.Keys);
            }
            foreach (int id in requests)
            {
                // SetResponse stores the terminate exception and signals the event, so any thread
                // blocked in GetSyncRequestResult wakes and rethrows it.
                SetResponse(new OneSocketResponseInfo(id, new OneSocketException(OneSocketExceptionType.OneSocketSenderTerminate)));
            }
        }

        public static void AddTwoWayConnection(string connectionID, OneSocketServerSender sender)
        {
            lock (TwoWayConnections)
            {
                if (TwoWayConnections.ContainsKey(connectionID))
                {
                    TwoWayConnections[connectionID] = sender;
                }
                else
                {
                    TwoWayConnections.Add(connectionID, sender);
                }
            }
        }

        /// <summary>
        /// A null remoteEndPointStr removes the connection unconditionally; otherwise it is removed
        /// only if the stored endpoint's text matches, so a disconnect from an old socket cannot
        /// drop a newer registration under the same ID.
        /// </summary>
        public static void RemoveTwoWayConnection(string connectionID, string remoteEndPointStr)
        {
            lock (TwoWayConnections)
            {
                if (TwoWayConnections.ContainsKey(connectionID))
                {
                    OneSocketServerSender removed = TwoWayConnections[connectionID];
                    IPEndPoint removedEndPoint = removed.EndPoint;
                    if (remoteEndPointStr == null || (removedEndPoint != null && removedEndPoint.ToString().Equals(remoteEndPointStr)))
                    {
                        TwoWayConnections.Remove(connectionID);
                        removed.Dispose();
                    }
                }
            }
        }

        public static IPEndPoint GetTwoWayEndPoint(string connectionID)
        {
            lock (TwoWayConnections)
            {
                if (TwoWayConnections.TryGetValue(connectionID, out OneSocketServerSender result))
                {
                    return result.EndPoint;
                }
            }
            return null;
        }

        /// <summary>
        /// Resolves an endpoint to a sender within the IP version of its address; a null endpoint
        /// or a non-IP address family yields null rather than an exception.
        /// </summary>
        private static IOneSocketServerSender ConnectInternal(int componentID, IPEndPoint endPoint)
        {
            if (OneSocket.SenderConfigured == false)
            {
                throw new OneSocketException(OneSocketExceptionType.OneSocketNotConfigured);
            }
            if (endPoint == null)
            {
                return null;
            }

            IPVersion version;
            if (endPoint.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork)
            {
                version = IPVersion.IPv4;
            }
            else if (endPoint.AddressFamily == System.Net.Sockets.AddressFamily.InterNetworkV6)
            {
                version = IPVersion.IPv6;
            }
            else
            {
                return null;
            }

            // Component ID -1 means any component: each group of that IP version is asked for the
            // endpoint and the first that knows it wins.
            if (componentID == -1)
            {
                AbsOneSocketServerGroupSender[] values;
                lock (GlobalSenders)
                {
                    // The groups are copied under the lock so GetSender runs without holding
                    // GlobalSenders.
                    values = GlobalSenders[version].Values.ToArray();
                }
                foreach (AbsOneSocketServerGroupSender oneSocketServerGroupSender in values)
                {
                    IOneSocketServerSender oneSocketServerSender = oneSocketServerGroupSender.GetSender(endPoint);
                    if (oneSocketServerSender != null)
                    {
                        return oneSocketServerSender;
                    }
                }
                return null;
            }
            else
            {
                AbsOneSocketServerGroupSender oneSocketServerGroupSender;
                // The ID is cast straight to EntityType; a value with no configured group gives
                // null.
                EntityType et = (EntityType)componentID;
                lock (GlobalSenders)
                {
                    // A component never configured for this IP version gives null, as the -1 path
                    // does, so Connect falls back to the preferred version.
                    GlobalSenders[version].TryGetValue(et, out oneSocketServerGroupSender);
                }
                return oneSocketServerGroupSender?.GetSender(endPoint);
            }
        }

        /// <summary>
        /// For a local component this always returns a new shortcut, even when no group sender was
        /// configured for it, so the shortcut path never reports failure; other destinations return
        /// the group sender or null with an error logged.
        /// </summary>
        internal static IOneSocketServerSender ConnectInternal(IPVersion version, EntityType destination)
        {
            if (OneSocket.SenderConfigured == false)
            {
                throw new OneSocketException(OneSocketExceptionType.OneSocketNotConfigured);
            }

            AbsOneSocketServerGroupSender value = null;
            lock (GlobalSenders)
            {
                object shortcut = GetComponentShortcut(destination);
                if (shortcut != null) // to add shortcuts
                {
                    // The configured group, or null if none exists, goes into the shortcut next to
                    // the local object.
                    GlobalSenders[version].TryGetValue(destination, out value);
                    return new OneSocketShortcut(shortcut, FireAndForget, value);
                }
                else
                {
                    GlobalSenders[version].TryGetValue(destination, out value);
                }
            }

            if (value == null)
            {
                OneSocket.WriteAll(Dortarix.Tools.Trace.Level.Error, new string[] { "OneSocket - Connect destination ", destination.ToString(), " failed!" });
            }

            return value;
        }

        /// <summary>
        /// Looks up a registered two-way connection; a null or empty ID returns null so callers can
        /// try other routes.
        /// </summary>
        private static IOneSocketServerSender ConnectInternal(string connectionID)
        {
            if (OneSocket.SenderConfigured == false)
            {
                throw new OneSocketException(OneSocketExceptionType.OneSocketNotConfigured);
            }
            if (string.IsNullOrEmpty(connectionID))
            {
                return null;
            }

            lock (TwoWayConnections)
            {
                if (TwoWayConnections.ContainsKey(connectionID))
                {
                    return TwoWayConnections[connectionID];
                }
            }

            return null;
        }

        /// <summary>
        /// Tries the endpoint first, then falls back to the component under the preferred IP
        /// version, and throws only if both give nothing.
        /// </summary>
        public static IOneSocketServerSender Connect(int componentID, IPEndPoint endPoint)
        {
            IOneSocketServerSender conn = null;
            conn = ConnectInternal(componentID, endPoint);

            if (conn == null)
            {
                EntityType componentEntityType;
                try
                {
                    // Casting an int to an enum type in C# does not check that the value is a
                    // defined member.
                    componentEntityType = (EntityType)componentID;
                }
                catch (Exception)
                {
                    throw new OneSocketException(OneSocketExceptionType.InvalidComponentID);
                }

                conn = ConnectInternal(OneSocket.PreferredVersion, componentEntityType);
            }

            if (conn == null)
            {
                throw new OneSocketException(OneSocketExceptionType.UndefinedEndpointOrComponentID);
            }
            return conn;
        }

        public static IOneSocketServerSender Connect(int componentID, string url)
        {
            IPEndPoint endpoint = null;
            if (!string.IsNullOrEmpty(url))
            {
                Uri externalUri = new Uri(url);
                // DnsSafeHost gives an IPv6 host without its brackets, which IPAddress.Parse
                // accepts.
                endpoint = new IPEndPoint(IPAddress.Parse(externalUri.DnsSafeHost), externalUri.Port);
            }
            return Connect(componentID, endpoint);
        }

        /// <summary>
        /// A registered two-way connection takes priority over the endpoint and component; unlike
        /// Connect(int, IPEndPoint), no preferred-version fallback is tried.
        /// </summary>
        public static IOneSocketServerSender Connect(string connectionID, int componentID, IPEndPoint endPoint)
        {
            IOneSocketServerSender conn = ConnectInternal(connectionID);

            if (conn == null)
            {
                conn = ConnectInternal(componentID, endPoint);
            }

            if (conn == null)
            {
                throw new OneSocketException(OneSocketExceptionType.UndefinedEndpointOrConnection);
            }
            return conn;
        }

        public static IOneSocketServerSender Connect(string connectionID)
        {
            IOneSocketServerSender conn = ConnectInternal(connectionID);

            if (conn == null)
            {
                throw new OneSocketConnectionIDNotFoundException(connectionID);
            }
            return conn;
        }

        public static IOneSocketServerSender Connect(EntityType destination)
        {
            // A local component resolves to a shortcut, so the exception below is only raised for
            // network destinations with no configured group.
            IOneSocketServerSender conn = ConnectInternal(OneSocket.PreferredVersion, destination);
            if (conn == null)
            {
                throw new OneSocketEntityTypeException(OneSocketExceptionType.UnableToConnectToDestination, destination);
            }

            return conn;
        }

        /// <summary>
        /// State for one pending async request: the callback, the caller's state object and the
        /// timeout timer.
        /// </summary>
        private class AsyncCallbackInfo
        {
            public AsyncCallback CallBack { get; set; }
            public object AsyncState { get; set; }
            public Timer AsyncTimer { get; set; }
        }

        /// <summary>
        /// Removing the entry under the lock ensures that, of a response and a timeout, only the
        /// first invokes the callback; the second finds no entry and does nothing.
        /// </summary>
        private static void FireCallBack(int requestID, bool timesOut, Exception exception)
        {
            try
            {
                AsyncCallbackInfo asyncCallbackInfo = null;
                lock (AsyncCallbacks)
                {
                    if (AsyncCallbacks.ContainsKey(requestID))
                    {
                        asyncCallbackInfo = AsyncCallbacks[requestID];

                        AsyncCallbacks.Remove(requestID);
                    }
                }
                if (asyncCallbackInfo != null)
                {
                    // Stop the timer and invoke callback
                    asyncCallbackInfo.AsyncTimer.Change(Timeout.Infinite, Timeout.Infinite);
                    // The timer was stopped on the previous line so it cannot fire during the
                    // callback; exceptions from the callback are caught below and logged rather
                    // than passed on.
                    asyncCallbackInfo.CallBack(new OneSocketAsyncResult(asyncCallbackInfo.AsyncState, timesOut, exception));
                    asyncCallbackInfo.AsyncTimer.Dispose();
                }
            }
            catch (Exception e)
            {
                OneSocket.WriteAll(Dortarix.Tools.Trace.Level.Error, new string[] { e.ToString() });
            }
        }

        /// <summary>
        /// Reports true while the request ID is still pending in any of the three tables.
        /// </summary>
        public static bool IsResponseWaiting(OneSocketRequestInfo request)
        {
            lock (SpecialSyncResult)
            {
                return SpecialSyncResult.ContainsKey(request.RequestID) || SpecialSyncResetEvent.ContainsKey(request.RequestID) || AsyncCallbacks.ContainsKey(request.RequestID);
            }
        }

        /// <summary>
        /// A reply is stored only if both sync entries still exist, so a reply arriving after a
        /// sync timeout removed them is dropped. The async path is tried next in every case, and
        /// FireCallBack ignores IDs it does not hold.
        /// </summary>
        internal static void SetResponse(OneSocketResponseInfo response)
        {
            lock (SpecialSyncResult)
            {
                if (SpecialSyncResult.ContainsKey(response.RequestID))
                {
                    if (SpecialSyncResetEvent.ContainsKey(response.RequestID))
                    {
                        SpecialSyncResult[response.RequestID] = response;
                        // Signalling after storing the result, inside the same lock, ensures the
                        // woken waiter sees the reply.
                        SpecialSyncResetEvent[response.RequestID].Set();
                    }
                }
            }
            FireCallBack(response.RequestID, false, response.Exp);
        }

        internal static int CreateSyncRequest()
        {
            lock (SpecialSyncResult)
            {
                // Add result request
                AutoResetEvent autoResetEvent = new AutoResetEvent(false);
                // The modulo keeps IDs in 0 to int.MaxValue - 1 without overflow: after
                // int.MaxValue - 2 comes int.MaxValue - 1, then (int.MaxValue) % int.MaxValue
                // gives 0.
                int requestID = SpecialRequestID;
                SpecialRequestID = (requestID + 1) % int.MaxValue;
                // The null placeholder marks the request as awaiting a reply; SetResponse fills it
                // only when this key is present.
                SpecialSyncResult.Add(requestID, null);
                SpecialSyncResetEvent.Add(requestID, autoResetEvent);
                return requestID;
            }
        }

        internal static int CreateAsyncCallbackRequest(AsyncCallback callBack, object state, int syncTimeout)
        {
            int requestID = -1;
            lock (SpecialSyncResult)
            {
                // The ID comes from the same counter under the same lock as sync requests, so both
                // kinds draw from a single sequence.
                requestID = SpecialRequestID;
                SpecialRequestID = (requestID + 1) % int.MaxValue;
            }

            // Add callback invocation request
            AsyncCallbackInfo asyncCallback = new AsyncCallbackInfo()
            {
                CallBack = callBack,
                AsyncState = state,
                AsyncTimer = new Timer(CallBackTimeout, requestID, syncTimeout, Timeout.Infinite)
            };
            // The timer was created with no period, so it fires at most once, syncTimeout
            // milliseconds after creation.
            lock (AsyncCallbacks)
            {
                AsyncCallbacks.Add(requestID, asyncCallback);
            }
            return requestID;
        }

        /// <summary>
        /// Runs on a timer thread and hands the callback off through FireAndForget, so
        /// FireAndForget must have been set by Init before any async request times out.
        /// </summary>
        private static void CallBackTimeout(object state)
        {
            OneSocket.WriteAll(Dortarix.Tools.Trace.Level.Debug, new string[] { "CallBackTimeout" });
            FireAndForget(() => FireCallBack((int)state, true, new OneSocketException(OneSocketExceptionType.CallBackTimeout)));
        }

        /// <summary>
        /// Blocks up to syncTimeout milliseconds for the reply; in every outcome after the wait the
        /// request's entries are removed and its event closed, so an ID can be waited on once.
        /// </summary>
        internal static object GetSyncRequestResult(int requestID, int syncTimeout)
        {
            AutoResetEvent autoResetEvent;
            lock (SpecialSyncResult)
            {
                // An ID not created by CreateSyncRequest, or already consumed, fails at once
                // instead of waiting.
                if (SpecialSyncResetEvent.TryGetValue(requestID, out autoResetEvent) == false)
                {
                    throw new OneSocketException(OneSocketExceptionType.SyncRequestResultNotFound);
                }
            }

            if (!autoResetEvent.WaitOne(syncTimeout))
            {
                lock (SpecialSyncResult)
                {
                    SpecialSyncResult.Remove(requestID);
                    SpecialSyncResetEvent.Remove(requestID);
                    autoResetEvent.Close();
                }
                // After this point a late reply finds no entries and is discarded by SetResponse.
                throw new TimeoutException("Sync invocation took too long.");
            }

            lock (SpecialSyncResult)
            {
                OneSocketResponseInfo response = SpecialSyncResult[requestID];
                SpecialSyncResult.Remove(requestID);
                SpecialSyncResetEvent.Remove(requestID);
                autoResetEvent.Close();
                // A reply with an exception is rethrown to the waiting caller; a remaining null
                // placeholder gives a null result.
                if (response != null)
                {
                    if (response.Exp == null)
                    {
                        return response.Result;
                    }
                    else
                    {
                        throw response.Exp;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Applies a health value from a peer to every group sender that knows that endpoint, not
        /// just the first; a null source is ignored.
        /// </summary>
        internal static void SetHealth(IPEndPoint source, byte health)
        {
            if (source == null)
            {
                return;
            }
            AbsOneSocketServerGroupSender[] values;
            lock (GlobalSenders)
            {
                // The address family of the source picks the IPv4 or IPv6 table through the
                // ToIPVersion extension.
                values = GlobalSenders[source.AddressFamily.ToIPVersion()].Values.ToArray();
            }
            foreach (AbsOneSocketServerGroupSender oneSocketServerGroupSender in values)
            {
                IOneSocketServerSender oneSocketServerSender = oneSocketServerGroupSender.GetSender(source);
                if (oneSocketServerSender != null)
                {
                    oneSocketServerSender.SetHealth(health);
                }
            }
        }
    }

    [Serializable]
    public class OneSocketInfo
    {
        /// <summary>
        /// Stamps every message with this process's listener endpoint, health, dedicated-thread
        /// setting and UTC creation time.
        /// </summary>
        private OneSocketInfo(bool isPing, int requestTimeout)
        {
            IsPing = isPing;
            RequestTimeout = requestTimeout;
            _healthEPSource = OneSocketListener.EndPoint;
            if (_healthEPSource != null)
            {
                // The address bytes are stored because the IPEndPoint field is not serialized.
                _healthEPSourceAddress = _healthEPSource.Address.GetAddressBytes();
                // Without a listener endpoint, the bytes stay null and the port 0, which
                // HealthEPSource later reads as IPAddress.Any on port 0.
                _healthEPSourcePort = _healthEPSource.Port;
            }

            // Health is 0 when no listener handler exists; with a handler it is 100 unless
            // HealthFunc is set, and any HealthFunc value above 100 is clamped to 100 below.
            if (OneSocketListener.HasHandler())
            {
                Health = OneSocket.HealthFunc == null ? (byte)100 : OneSocket.HealthFunc();
            }
            else
            {
                Health = 0;
            }

            if (Health > 100)
            {
                Health = 100;
            }

            DedicatedThread = OneSocketSender.DedicatedThread;

            CreationDate = DateTime.UtcNow;
        }

        /// <summary>
        /// Ping messages expire 1000 ms after creation.
        /// </summary>
        public OneSocketInfo(string connectionID) : this(true, 1000)
        {
            ConnectionID = connectionID;
        }

        /// <summary>
        /// Requests and responses never expire when OneSocket.ConnectionIdentifier is null (timeout
        /// -1); otherwise they expire after 15000 ms.
        /// </summary>
        public OneSocketInfo(int requestID, bool isRequest, bool canSendToOther, string connectionID, int syncTimeout) : this(false, OneSocket.ConnectionIdentifier == null ? -1 : 15000)
        {
            ConnectionID = connectionID;
            // An explicitly forced instance context overrides the one taken from the hosting
            // context.
            InstanceName = OneSocket.ForceInstanceContext ?? HostingHelper.GetInstanceFromContext();
            RequestID = requestID;
            IsRequest = isRequest;
            CanSendToOther = canSendToOther;

            SyncTimeout = syncTimeout;
        }

        public override string ToString()
        {
            return "OneSocketInfo (" + ConnectionID + ", " + InstanceName + ", " + RequestID.ToString() + ", " + IsRequest.ToString() + ", " + IsPing.ToString() + ", " + CanSendToOther.ToString() + ")";
        }

        public string ConnectionID { get; set; }
        public bool IsPing { get; set; }
        public bool IsRequest { get; set; }
        public int RequestID { get; set; }
        public string InstanceName { get; set; }
        /// <summary>
        /// The [NonSerialized] fields below are left out of [Serializable] serialization and hold
        /// default values on a deserialized copy.
        /// </summary>
        [NonSerialized]
        public bool CanSendToOther;
        [NonSerialized]
        public DateTime CreationDate;
        [NonSerialized]
        public int SyncTimeout;

        [NonSerialized]
        private IPEndPoint _healthEPSource;
        private byte[] _healthEPSourceAddress;
        private int _healthEPSourcePort;

        /// <summary>
        /// Rebuilds the endpoint lazily from the serialized bytes and port, since the IPEndPoint
        /// field itself is not carried over.
        /// </summary>
        public IPEndPoint HealthEPSource
        {
            get
            {
                if (_healthEPSource == null)
                {
                    _healthEPSource = new IPEndPoint(_healthEPSourceAddress == null ? IPAddress.Any : new IPAddress(_healthEPSourceAddress), _healthEPSourcePort);
                }
                return _healthEPSource;
            }
        }

        public byte Health { get; private set; }
        public bool DedicatedThread { get; private set; }

        [NonSerialized]
        public int RequestTimeout;

        /// <summary>
        /// A negative timeout means the message never expires. Example: with RequestTimeout 1000 it
        /// is expired once more than 1000 ms of UTC time have passed since CreationDate.
        /// </summary>
        public bool IsExpired()
        {
            if (RequestTimeout < 0) { return false; }
            return CreationDate.AddMilliseconds(RequestTimeout) < DateTime.UtcNow;
        }
    }

    [Serializable]
    public class OneSocketRequestInfo : OneSocketInfo
    {
        /// <summary>
        /// Builds a request: the request ID and sync timeout go to the base constructor, which also
        /// sets the message timeout from ConnectionIdentifier.
        /// </summary>
        public OneSocketRequestInfo(int syncTimeout, string remoteObjectID, string connectionID, bool canSendToOther, IPEndPoint endPoint, EntityType entityTo, int requestID, bool sync, string type, string methodName, params object[] arguments) : base(requestID, true, canSendToOther, connectionID, syncTimeout)
        {
            RemoteObjectID = remoteObjectID;
            _endPoint = endPoint;
            if (_endPoint != null)
            {
                // As in the base class, the endpoint is kept as bytes and port so it can be
                // rebuilt after deserialization.
                _endPointAddress = endPoint.Address.GetAddressBytes();
                _endPointPort = endPoint.Port;
            }
            MethodName = methodName;
            Arguments = arguments;
            Sync = sync;
            Type = type;
            EntityTo = entityTo;
        }

        public override string ToString()
        {
            return base.ToString() + Environment.NewLine + "OneSocketRequestInfo (" + RemoteObjectID + ", " + EntityTo + ", " + EndPoint + ", " + Type + ", " + MethodName + ", " + Sync.ToString() + ", " + CanSendToOther.ToString() + ")";
        }

        public string RemoteObjectID { get; set; }
        public EntityType EntityTo { get; set; }

        [NonSerialized]
        private IPEndPoint _endPoint;
        private byte[] _endPointAddress;
        private int _endPointPort;

        /// <summary>
        /// Rebuilt lazily from the serialized bytes; a request created with a null endpoint yields
        /// IPAddress.Any on port 0.
        /// </summary>
        public IPEndPoint EndPoint
        {
            get
            {
                if (_endPoint == null)
                {
                    _endPoint = new IPEndPoint(_endPointAddress == null ? IPAddress.Any : new IPAddress(_endPointAddress), _endPointPort);
                }
                return _endPoint;
            }
        }

        public string Type { get; set; }
        public string MethodName { get; set; }
        /// <summary>
        /// Arguments travel with the request, so each must itself be serializable by whichever
        /// serializer carries these messages.
        /// </summary>
        public object[] Arguments { get; set; }
        public bool Sync { get; set; }
    }

    [Serializable]
    public class OneSocketResponseInfo : OneSocketInfo
    {
        /// <summary>
        /// Failure reply: the result stays null. By C# overload resolution, an argument of static
        /// type Exception selects this constructor, while an exception typed as object would select
        /// the result constructor.
        /// </summary>
        public OneSocketResponseInfo(int requestID, Exception e) : base(requestID, false, false, null, -1)
        {
            Result = null;
            Exp = e;
        }

        /// <summary>
        /// Success reply carrying a result and no exception; GetSyncRequestResult returns Result
        /// only when Exp is null.
        /// </summary>
        public OneSocketResponseInfo(int requestID, object result) : base(requestID, false, false, null, -1)
        {
            Result = result;
            Exp = null;
        }

        public override string ToString()
        {
            // A null result prints as the text "null".
            return base.ToString() + Environment.NewLine + "OneSocketResponseInfo " + (Result ?? "null");
        }

        public Exception Exp { get; set; }
        public object Result { get; set; }
    }

    [Serializable]
    public class OneSocketRemoteDebugCommand : OneSocketInfo
    {
        public string Command { get; set; }

        /// <summary>
        /// Built through the ping constructor, so a debug command has IsPing set and expires 1000
        /// ms after creation.
        /// </summary>
        public OneSocketRemoteDebugCommand(string connectionID, string command) : base(connectionID)
        {
            Command = command;
        }
    }
}
