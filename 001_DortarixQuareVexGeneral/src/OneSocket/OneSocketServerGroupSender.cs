/*
 * Spreads remote requests for one entity type across a group of peer endpoints, each served by its
 * own OneSocketServerSender kept in a dictionary keyed by endpoint. Two endpoint sets are tracked:
 * AllEndPoints, the configured list, and ActiveEndPoints, the connected subset kept by
 * AddConnection and RemoveConnection; endpoints pass through RemoveScopeID before entering either
 * so they match the dictionary keys. Requests with no target go to Balance, a random pick weighted
 * by health score, while queued OneSocketRequestInfo items from Distribute go round-robin.
 * UpdateEndPoints reconciles the senders with a new list. AllEndPointsLock, the ActiveEndPoints
 * list and the sender dictionary each serve as the lock for their own state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Dortarix.Tools.Trace;
using Dortarix.Tools;

namespace Dortarix.QuareVex.General.OneSocket
{
    public class OneSocketServerGroupSender : AbsOneSocketServerGroupSender
    {
        /// <summary>
        /// Entity type handed to every sender created here and reported in log lines and in the
        /// UnavailableService exception.
        /// </summary>
        private EntityType ToEntityType;
        /// <summary>
        /// Round-robin counter for EnqueueRequest(info); it only grows and is read modulo the
        /// length of whichever endpoint list is in use.
        /// </summary>
        private int lastIPEndPoint;
        protected bool Inited;

        /// <summary>
        /// Sets only the target type, so ActiveEndPoints and AllEndPoints stay null; a derived type
        /// has to assign them before any method locks on or iterates them, since lock on a null
        /// reference throws.
        /// </summary>
        protected OneSocketServerGroupSender(EntityType to)
        {
            this.ToEntityType = to;
        }

        public OneSocketServerGroupSender(EntityType to, params IPEndPoint[] endPoints)
        {
            if (Inited) return;
            Inited = true;
            this.ToEntityType = to;

            // Active list starts as every given endpoint with its scope ID removed, so all peers
            // count as usable until RemoveConnection says otherwise.
            ActiveEndPoints = (new List<IPEndPoint>(endPoints)).ConvertAll(endPoint => OneSocketExtensionMethods.RemoveScopeID(endPoint));

            // Separate array rather than the same list, so later Add and Remove calls on
            // ActiveEndPoints leave AllEndPoints unchanged.
            AllEndPoints = ActiveEndPoints.ToArray();           

            // Duplicate endpoints in the input get a single sender, because an existing key is
            // skipped.
            foreach (var endPoint in AllEndPoints)
                if (!OneSocketSenders.ContainsKey( endPoint ))
                    OneSocketSenders.Add(endPoint, new OneSocketServerSender(to, endPoint));
        }
        protected List<IPEndPoint> ActiveEndPoints;
        protected object AllEndPointsLock = new object();
        protected IPEndPoint[] AllEndPoints;
        protected Dictionary<IPEndPoint, OneSocketServerSender> OneSocketSenders = new Dictionary<IPEndPoint, OneSocketServerSender>();
        /// <summary>
        /// Replaces AllEndPoints, creates and activates senders for endpoints that are new, then
        /// disposes the senders whose endpoint is absent from endPoints and drops them from the
        /// active list.
        /// </summary>
        public override void UpdateEndPoints(IPEndPoint[] endPoints, bool twoWaySocket)
        {
            lock (AllEndPointsLock)
            {
                AllEndPoints = (new List<IPEndPoint>(endPoints)).ConvertAll(ep => OneSocketExtensionMethods.RemoveScopeID(ep)).ToArray();

                foreach (var endPoint in AllEndPoints)
                {
                    lock (OneSocketSenders)
                    {
                        if (!OneSocketSenders.ContainsKey(endPoint))
                        {
                            OneSocket.WriteAll(Level.Info, new string[] { "Update EndPoint - Add ComponentID:", ToEntityType.ToString(), " endPoint:", endPoint == null ? "null" : endPoint.ToString() });
                            OneSocketServerSender sender;
                            // With twoWaySocket the sender also listens on its connection; either
                            // kind is stored under the same key type.
                            if (twoWaySocket) sender = new OneSocketServerSenderListener(ToEntityType, endPoint, OneSocketSender.FireAndForget, OneSocket.ConnectionIdentifier);
                            else sender = new OneSocketServerSender(ToEntityType, endPoint, OneSocket.ConnectionIdentifier);
                            OneSocketSenders.Add(endPoint, sender);

                            // A newly added endpoint becomes eligible for Balance and round-robin
                            // at once.
                            AddConnection(endPoint);
                        }
                    }
                }
            }

            // Keys are gathered first because removing from a Dictionary while enumerating its
            // Keys throws InvalidOperationException.
            var keysRemoved = new List<IPEndPoint>();
            lock (OneSocketSenders)
            {
                foreach (var key in OneSocketSenders.Keys)
                {
                    if (!endPoints.Contains(key))
                    {
                        keysRemoved.Add(key);
                    }
                }
            }
            foreach (var endpoint in keysRemoved)
            {
                OneSocketServerSender r = null;
                OneSocket.WriteAll(Level.Info, new string[] { "Update EndPoint - Remove endPoint:", endpoint.ToString() });
                lock (OneSocketSenders)
                {
                    // The sender is taken out under the lock but disposed after it is released, so
                    // Dispose never runs while other threads wait on the dictionary.
                    r = OneSocketSenders[endpoint];
                    OneSocketSenders.Remove(endpoint);
                }
                r.Dispose();


                RemoveConnection(endpoint);
            }
        }

        
        /// <summary>
        /// Round-robin routing for queued requests. With 3 active endpoints and the counter at 7,
        /// index 7 % 3 = 1 is used and the counter becomes 8; when no endpoint is active it cycles
        /// over AllEndPoints instead.
        /// </summary>
        internal void EnqueueRequest(OneSocketRequestInfo info)
        {
            IPEndPoint endPoint;
            IPEndPoint[] allEndPoints;
            // Only the array reference is read under the lock; UpdateEndPoints assigns a new array
            // instead of changing the old one, so the local copy stays consistent.
            lock (AllEndPointsLock)
                allEndPoints = AllEndPoints;

            lock (ActiveEndPoints)
            {
                if (ActiveEndPoints.Count == 0)
                {
                    endPoint = allEndPoints[lastIPEndPoint % allEndPoints.Length];
                }
                else endPoint = ActiveEndPoints[lastIPEndPoint % ActiveEndPoints.Count];
                lastIPEndPoint++;
            }

            OneSocketServerSender sender = null;

            // The indexer throws KeyNotFoundException if the chosen endpoint has no sender.
            lock (OneSocketSenders)
                sender = OneSocketSenders[endPoint];

            sender.EnqueueRequest(info);
        }
        /// <summary>
        /// Uses the health scores of the peer servers to choose where a request is sent.
        /// </summary>
        /// <param name="endPoints"></param>
        /// <returns></returns>
        private IPEndPoint Balance(IPEndPoint[] endPoints)
        {
            var arr = new int[endPoints.Length];
            int i;
            for (i = 0; i < endPoints.Length; i++)
            {
                OneSocketServerSender sender = null;
                lock (OneSocketSenders)
                {
                    sender = OneSocketSenders[endPoints[i]];
                }
                var pre = i >= 1 ? arr[i - 1] : 0;
                arr[i] = pre + sender.HealthScore;
            }

            int randValue;
            // System.Random is not thread-safe, so the shared instance is only used under its own
            // lock.
            lock (randBalance)
            {
                randValue = randBalance.Next(arr[endPoints.Length - 1]);
            }

            // Default to the last endpoint for the case where no running total exceeds the draw.
            var index = endPoints.Length - 1;
            for (int j = 0; j < endPoints.Length; j++)
                if (randValue < arr[j])
                {
                    index = j;
                    break;
                }
            return endPoints[index];
        }

        private Random randBalance = new Random();
        

        /// <summary>
        /// Sends one request to every known sender except the one whose endpoint equals the local
        /// listener's, so the process does not call itself. The senders are copied first so the
        /// lock is not held while enqueuing, and each request uses the default timeout without
        /// redirection to another peer.
        /// </summary>
        internal void EnqueueBroadcastRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            List<OneSocketServerSender> senders;
            lock (OneSocketSenders)
                senders = new List<OneSocketServerSender>(OneSocketSenders.Values);
            foreach (var sender in senders)
            {
                if(!sender.EndPoint.Equals(OneSocketListener.EndPoint))
                {
                    sender.EnqueueRequest(false, false, OneSocket.DefaultTimeout, null, callback, state, type, methodName, parameters);
                }
            }
        }

        /// <summary>
        /// With a null endPoint, a target is chosen by Balance among the active endpoints, or
        /// UnavailableService is thrown when none is active; the chosen endpoint is written back
        /// through ref so the caller can reuse it. The sender's return value is passed through,
        /// which for sync calls is the reply.
        /// </summary>
        internal object EnqueueRequest(ref IPEndPoint endPoint, bool canSendToOther,bool sync, int syncTimeout, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            if (endPoint == null)
            {
                IPEndPoint[] endPoints;
                lock (ActiveEndPoints)
                {
                    if (ActiveEndPoints.Count == 0) throw new OneSocketEntityTypeException(OneSocketExceptionType.UnavailableService, ToEntityType);
                    endPoints = ActiveEndPoints.ToArray();
                }

                endPoint = Balance(endPoints);
            }

            OneSocketServerSender sender = null;
            lock (OneSocketSenders)
                sender = OneSocketSenders[endPoint];
            return sender.EnqueueRequest(canSendToOther, sync, syncTimeout, null, callback, state, type, methodName, parameters);
        }

        /// <summary>
        /// Routes a reply for requestID to the sender of the given endpoint; an unknown endpoint
        /// makes the indexer throw.
        /// </summary>
        public void EnqueueResponse(IPEndPoint endPoint, int requestID, object result)
        {
            OneSocketServerSender sender = null;
            lock (OneSocketSenders)
                sender = OneSocketSenders[endPoint];
            sender.EnqueueResponse(requestID, result);
        }

        /// <summary>
        /// If the endpoint is this process's own listener for that address family and a local
        /// component exists for the entity type, an in-process shortcut is returned instead of a
        /// socket sender. Otherwise the stored sender is returned, or null when the endpoint is
        /// unknown.
        /// </summary>
        public override IOneSocketServerSender GetSender(IPEndPoint endpoint)
        {
            if (endpoint.Equals(OneSocketListener.GetEndPoint(endpoint.AddressFamily)))
            {
                var component = OneSocketSender.GetComponentShortcut(ToEntityType);
                if (component != null) return new OneSocketShortcut(component, OneSocketSender.FireAndForget, this);
            }
            OneSocketServerSender sender = null;
            lock (OneSocketSenders)
            {
                OneSocketSenders.TryGetValue(endpoint, out sender);
            }
            return sender;
        }

        /// <summary>
        /// Scope ID is stripped so the value matches what AddConnection stored; List.Remove drops
        /// only the first equal entry.
        /// </summary>
        public override void RemoveConnection(IPEndPoint iPEndPoint)
        {
            lock (ActiveEndPoints)
                ActiveEndPoints.Remove(OneSocketExtensionMethods.RemoveScopeID(iPEndPoint));
        }

        /// <summary>
        /// Returns false without queuing anything when no endpoint is active; otherwise each item
        /// is sent round-robin. The foreach casts every item to OneSocketRequestInfo, so any other
        /// OneSocketInfo subtype throws InvalidCastException.
        /// </summary>
        public override bool Distribute(List<OneSocketInfo> distribute)
        {
            lock (ActiveEndPoints)
            {
                if (ActiveEndPoints.Count == 0) return false;
            }

            foreach (OneSocketRequestInfo info in distribute)
            {
                EnqueueRequest(info);
            }
            return true;
        }


        /// <summary>
        /// List.Add does not check for duplicates, so an endpoint added twice gets two round-robin
        /// slots until removed twice.
        /// </summary>
        public override void AddConnection(IPEndPoint iPEndPoint)
        {
            lock (ActiveEndPoints)
                ActiveEndPoints.Add(OneSocketExtensionMethods.RemoveScopeID(iPEndPoint));
        }

        /// <summary>
        /// Returns a copy, so callers can iterate it without holding the lock.
        /// </summary>
        public IPEndPoint[] GetActiveConnections()
        {
            lock (ActiveEndPoints)
            {
                if (ActiveEndPoints != null)
                    return ActiveEndPoints.ToArray();
                return new List<IPEndPoint>().ToArray();
            }
        }

        /// <summary>
        /// Disposes every sender and empties the dictionary; afterwards any indexer lookup by
        /// endpoint throws.
        /// </summary>
        public override void Terminate()
        {
            foreach (var sender in OneSocketSenders.Values)
            {
                sender.Dispose();
            }
            OneSocketSenders.Clear();
        }

        /// <summary>
        /// Returns null, not an empty array, when there are no senders.
        /// </summary>
        public OneSocketServerSender[] GetAllEndPoints()
        {
            if(OneSocketSenders.Count > 0) return OneSocketSenders.Values.ToArray();
            return null;
        }

        /// <summary>
        /// AllEndPointsLock is held for the whole loop, so UpdateEndPoints waits until every sender
        /// has been pinged.
        /// </summary>
        public override void Ping()
        {
            lock (AllEndPointsLock)
            {
                foreach (var endPoint in AllEndPoints)
                {
                    OneSocketServerSender sender = null;
                    lock (OneSocketSenders)
                    {
                        sender = OneSocketSenders[endPoint];
                    }

                    sender.Ping();
                }
            }
        }

        #region API2:  Shadow APIs

        /// <summary>
        /// Async Request with async callback
        /// </summary>
        /// <param name="syncTimeout">timeout in milliseconds</param>
        /// <param name="callback"></param>
        /// <param name="state"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        public override void AsyncRequest(int syncTimeout, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            // A null endpoint makes EnqueueRequest pick a balanced target; redirection to another
            // peer is allowed.
            IPEndPoint endPoint = null;
            EnqueueRequest(ref endPoint, true, false, syncTimeout, callback, state, type, methodName, parameters);
        }

        #endregion

        #region API2:  Shadow APIs

        /// <summary>
        /// Async Request, async callback
        /// </summary>
        /// <param name="canSendToOther"></param>
        /// <param name="asyncTimeout">async timeout</param>
        /// <param name="callback"></param>
        /// <param name="state"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        public override void AsyncRequest(bool canSendToOther, int asyncTimeout, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // Caller controls redirection and the timeout; no endpoint is fixed, so Balance picks
            // one.
            EnqueueRequest(ref endPoint, canSendToOther, false, asyncTimeout, callback, state, type, methodName, parameters);
        }

        /// <summary>
        /// Async Request, async callback
        /// </summary>
        /// <param name="callback"></param>
        /// <param name="state"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        public override void AsyncRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // Same as the callback overload above but with the default timeout.
            EnqueueRequest(ref endPoint, true, false, OneSocket.DefaultTimeout, callback, state, type, methodName, parameters);
        }

        /// <summary>
        /// Async Request, async callback
        /// </summary>
        /// <param name="endPoint"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        public override void AsyncRequest(ref IPEndPoint endPoint, string type, string methodName, params object[] parameters)
        {
            // If endPoint is null on entry, the balanced choice is written back to it; no callback
            // is attached.
            EnqueueRequest(ref endPoint, true, false, OneSocket.DefaultTimeout, null, null, type, methodName, parameters);
        }

        /// <summary>
        /// Async request to broadcast, async callback
        /// </summary>
        /// <param name="callback"></param>
        /// <param name="state"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        public override void AsyncBroadcastRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            EnqueueBroadcastRequest(callback, state, type, methodName, parameters);
        }

        /// <summary>
        /// SyncRequest to specific peer
        /// </summary>
        /// <param name="endPoint"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public override object SyncRequest(ref IPEndPoint endPoint, string type, string methodName, params object[] parameters)
        {
            // Blocks until the reply or the default timeout, sending to endPoint or to a balanced
            // choice written back when it is null.
            return EnqueueRequest(ref endPoint, true, true, OneSocket.DefaultTimeout, null, null, type, methodName, parameters);
        }

        /// <summary>
        /// Fire-and-forget request
        /// </summary>
        /// <param name="syncTimeout"></param>
        /// <param name="canSendToOther"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        public override void AsyncRequest(int syncTimeout, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // No callback or state is passed, so the result of the call is not reported back to
            // the caller.
            EnqueueRequest(ref endPoint, canSendToOther, false, syncTimeout, null, null, type, methodName, parameters);
        }
        /// <summary>
        /// SyncRequest
        /// </summary>
        /// <param name="canSendToOther"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public override object SyncRequest(bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // Sync call with the default timeout to a balanced target.
            return EnqueueRequest(ref endPoint, canSendToOther, true, OneSocket.DefaultTimeout, null, null, type, methodName, parameters);
        }
        /// <summary>
        /// SyncRequest
        /// </summary>
        /// <param name="timeout"></param>
        /// <param name="canSendToOther"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public override object SyncRequest(int timeout, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // Sync call with the given timeout to a balanced target.
            return EnqueueRequest(ref endPoint, canSendToOther, true, timeout, null, null, type, methodName, parameters);
        }
        /// <summary>
        /// SyncRequest
        /// </summary>
        /// <param name="discardable"></param>
        /// <param name="canSendToOther"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public override object SyncRequest(bool discardable, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // Sync call with the default timeout to a balanced target; canSendToOther is forwarded
            // to the sender.
            return EnqueueRequest(ref endPoint, canSendToOther, true, OneSocket.DefaultTimeout, null, null, type, methodName, parameters);
        }
        /// <summary>
        /// SyncRequest
        /// </summary>
        /// <param name="timeout"></param>
        /// <param name="remoteObjectID"></param>
        /// <param name="type"></param>
        /// <param name="methodName"></param>
        /// <param name="parameters"></param>
        /// <returns></returns>
        public override object SyncRequest(int timeout, string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            IPEndPoint endPoint = null;
            // Sync call with the given timeout to a balanced target, with redirection to another
            // peer allowed.
            return EnqueueRequest(ref endPoint, true, true, timeout, null, null, type, methodName, parameters);
        }
        #endregion
    }
}
