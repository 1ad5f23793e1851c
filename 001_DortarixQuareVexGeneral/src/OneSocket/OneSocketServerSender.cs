/*
 * Sends OneSocket messages to one remote endpoint over a single TCP connection, and rebuilds that
 * connection when it fails. Requests, responses, pings and debug commands all go through
 * SendRequest, which checks expiry, connects on demand, serializes with BinaryFormatter, LZ4-wraps
 * the bytes and hands them to NetworkStreamWrite. Writers share FlushQueue and let one thread at a
 * time drain it into a BufferedStream; a 50 ms timer drains any stragglers. A connect or write
 * failure goes to RecoverConnection, which parks messages in SpecialChannelQueue and starts
 * recoverTimer; Recover then reconnects, lets the group take movable messages and resends the
 * rest.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading;
using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using Dortarix.Tools.Trace;
using LZ4;
using Level = Dortarix.Tools.Trace.Level;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// Once Dispose has run, the disposed flag makes CanDoSendRequest refuse every message, and
    /// SendRequest never opens a new connection.
    /// </summary>
    public class OneSocketServerSender : IOneSocketServerSender, IDisposable
    {
        /// <summary>
        /// Milliseconds. It is both the wait for BeginConnect in StartConnection and the first
        /// delay and period of DisconnectDetectionTimer, so once connected the sender pings every 5
        /// seconds.
        /// </summary>
        private const int CONNECT_TIMEOUT = 5000;
        /// <summary>
        /// Created by StartConnection when missing, and disposed and nulled by Terminate, so each
        /// reconnect after a recovery starts a fresh one.
        /// </summary>
        private Timer DisconnectDetectionTimer = null;
        /// <summary>
        /// True for senders built from an endpoint and false for one wrapping an accepted
        /// TcpClient. When false, RecoverConnection disposes the sender instead of reconnecting.
        /// </summary>
        private bool RecoverConnectionIfLost;
        /// <summary>
        /// Copied into every OneSocketRequestInfo built by EnqueueRequest; null when the
        /// two-argument constructor is used.
        /// </summary>
        private string ConnectionIdentifier;
        private bool disposed = false;

        /// <summary>
        /// Wraps an already connected client. The chained constructor runs first and sets
        /// RecoverConnectionIfLost to true, then this body overrides it to false, so a lost
        /// connection disposes this sender. The cast throws InvalidCastException if RemoteEndPoint
        /// is not an IPEndPoint.
        /// </summary>
        public OneSocketServerSender(TcpClient client) :
            this(EntityType.QUAREVEX_SERVER, (IPEndPoint)client.Client.RemoteEndPoint)
        {
            this.SpecialChannel = client;
            this.RecoverConnectionIfLost = false;
            return;
        }

        public OneSocketServerSender(EntityType toEntity, IPEndPoint endPoint) : this(toEntity, endPoint, null)
        {
        }

        /// <summary>
        /// Raw stream of SpecialChannel. NetworkStreamWrite creates it lazily with a 3000 ms write
        /// timeout, and Terminate nulls it; a null value is what makes the next write fetch a
        /// stream from the new client.
        /// </summary>
        private NetworkStream networkStream = null;

        public OneSocketServerSender(EntityType toEntity, IPEndPoint endPoint, string connectionIdentifier)
        {
            // The stored endpoint passes through RemoveScopeID; Recover uses this stored value to
            // reconnect and to remove the connection from the group and add it back.
            this.EndPoint = endPoint.RemoveScopeID();
            this.SpecialChannelQueue = new List<OneSocketInfo>();
            this.ToEntity = toEntity;
            this.ConnectionIdentifier = connectionIdentifier;
            this.RecoverConnectionIfLost = true;
            // Any address family other than InterNetwork is recorded as IPv6.
            this.IPVersion =
                endPoint.AddressFamily == AddressFamily.InterNetwork
                    ? IPVersion.IPV4
                    : IPVersion.IPV6;
            return;
        }

        /// <summary>
        /// Taken around the creation and teardown of SpecialChannel, networkStream and
        /// bufferedNetworkStream, and around every change to SpecialChannelQueue and recoverTimer.
        /// A non-null recoverTimer under this lock is the signal that a recovery is running and
        /// that new messages must be queued.
        /// </summary>
        private object SocketRecoverControl = new object();
        /// <summary>
        /// Frames waiting to be written. Any thread may enqueue, but only the holder of
        /// FlushBufferControl dequeues and calls SendMessage, which keeps frames from different
        /// threads from interleaving on the stream.
        /// </summary>
        private ConcurrentQueue<Tuple<byte[], OneSocketInfo>> FlushQueue = new ConcurrentQueue<Tuple<byte[], OneSocketInfo>>();
        private object FlushBufferControl = new object();
        /// <summary>
        /// Wraps networkStream with a buffer of OneSocket.NetworkBufferSize bytes, so several
        /// frames are written before a single Flush.
        /// </summary>
        private BufferedStream bufferedNetworkStream = null;
        /// <summary>
        /// One-shot timer that is re-armed to 50 ms after each drain. When it fires, FlushStream
        /// writes frames enqueued by threads that failed to take FlushBufferControl after the drain
        /// loop had already finished.
        /// </summary>
        private Timer flushBufferedNetworkStream;

        /// <summary>
        /// Runs on DisconnectDetectionTimer every CONNECT_TIMEOUT ms and does nothing while a
        /// recovery is running. Otherwise it sends a ping, so a dead connection shows up as a
        /// failing write, which starts RecoverConnection. Exceptions are swallowed so the timer
        /// callback does not throw.
        /// </summary>
        private void DisconnectDetection(object dummy)
        {
            try
            {
                lock (SocketRecoverControl)
                {
                    if (this.recoverTimer != null)
                        return;
                }
                this.Ping();
            }
            catch
            {
            }

            return;
        }

        /// <summary>
        /// Sends one message of any kind. The order is: reject expired or unwanted messages,
        /// connect if needed (or queue during recovery), serialize, compress, check the size, then
        /// pass the frame to NetworkStreamWrite through FireAndForget. Exceptions are logged, not
        /// thrown; this includes the serialization error rethrown below.
        /// </summary>
        public void SendRequest(OneSocketInfo socketInfo)
        {
            try
            {
                if (!CanDoSendRequest(socketInfo))
                    return;

                DateTime begin = DateTime.Now;
                lock (this.SocketRecoverControl)
                {
                    try
                    {
                        // While recoverTimer exists, the message is parked in SpecialChannelQueue,
                        // and Recover later resends it or hands it to the group.
                        if (this.recoverTimer == null)
                        {
                            if (this.SpecialChannel == null)
                            {
                                // Dispose sets the flag under this same lock, so it can change
                                // between CanDoSendRequest and here; a disposed sender drops the
                                // message rather than reconnect.
                                if (disposed) return;

                                OneSocket.WriteAll(Level.DEBUG, "OneSocket - Start connection (", this.EndPoint == null ? "null" : this.EndPoint.ToString(), ")");
                                this.SpecialChannel = this.StartConnection();
                            }
                        }
                        else
                        {
                            this.SpecialChannelQueue.Add(socketInfo);
                            return;
                        }
                    }
                    catch (Exception getClientException)
                    {
                        try
                        {
                            OneSocket.WriteAll(Level.WARN, "OneSocket - ", getClientException.ToString());
                        }
                        catch { }
                        // A failed connect sends this message to RecoverConnection, which queues
                        // it for resend. RecoverConnection takes SocketRecoverControl again, which
                        // Monitor allows on the same thread.
                        this.RecoverConnection(socketInfo);
                        return;
                    }
                }

                byte[] raw;
                try
                {
                    HostingHelper.SetInstanceContext(socketInfo.InstanceName);
                    raw = SerializeMember(socketInfo);
                }
                catch (Exception serialException)
                {
                    // A synchronous request's waiter receives the serialization exception as its
                    // response instead of waiting out its timeout. The rethrow then reaches the
                    // outer catch and is only logged.
                    AbortRequest(socketInfo, serialException);
                    throw;
                }

                if (raw == null) return;

                var rawcompressed = LZ4Codec.Wrap(raw);
                int rawLen = rawcompressed.Length;

                // The limit applies to the compressed, wrapped bytes: 100 * 1024 * 1024 =
                // 104,857,600. A larger message is dropped with a warning and no abort response,
                // so a synchronous caller waits for its own timeout.
                if (rawLen > 100 * 1024 * 1024)
                {
                    OneSocket.WriteAll(Level.WARN,
                        "Message will not be sent! It is too big: ", rawLen.ToString(), "bytes", Environment.NewLine,
                        socketInfo.ToString());
                    return;
                }

                OneSocketSender.FireAndForget(
                    new Action<byte[], OneSocketInfo>(NetworkStreamWrite),
                    new object[] { rawcompressed, socketInfo });
            }
            catch (Exception e)
            {
                try
                {
                    OneSocket.WriteAll(Level.WARN, "OneSocket - ", e.ToString());
                }
                catch { }
            }
        }

        /// <summary>
        /// Returns false, without throwing, in four cases: a null message, a disposed sender, an
        /// expired message (whose sync waiter gets a RequestExpired exception as its response), or
        /// a synchronous request nobody is waiting for anymore.
        /// </summary>
        private bool CanDoSendRequest(OneSocketInfo socketInfo)
        {
            if (socketInfo == null || disposed)
                return false;

            if (socketInfo.IsExpired())
            {
                string msgExpired = "Request expired! It will not be sent!";
                OneSocket.WriteAll(Level.INFO, "OneSocket - ", msgExpired, " ", socketInfo.ToString());
                AbortRequest(socketInfo, new OneSocketException(OneSocketExceptionType.RequestExpired));
                return false;
            }

            if (socketInfo.IsRequest)
            {
                OneSocketRequestInfo reqInfo = (OneSocketRequestInfo)socketInfo;
                if (reqInfo.Sync)
                {
                    if (!OneSocketSender.IsResponseWaiting(reqInfo))
                    {
                        OneSocket.WriteAll(Level.INFO, "OneSocket - Request will not be sent! ", "No one is waiting for response anymore! ", socketInfo.ToString());
                        return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Only synchronous requests get an error response, built from their RequestID; async
        /// requests, responses and pings are dropped silently.
        /// </summary>
        private static void AbortRequest(OneSocketInfo socketInfo, Exception e)
        {
            if (socketInfo.IsRequest)
            {
                OneSocketRequestInfo reqInfo = (OneSocketRequestInfo)socketInfo;
                if (reqInfo.Sync)
                {
                    OneSocketSender.SetResponse(new OneSocketResponseInfo(reqInfo.RequestID, e));
                }
            }
        }

        /// <summary>
        /// Writes one compressed frame. The first call after a (re)connect builds networkStream and
        /// bufferedNetworkStream from SpecialChannel. With no channel, the frame is not written and
        /// RecoverConnection queues its message instead. Any write or flush error also triggers
        /// RecoverConnection, passing the message last taken from the queue.
        /// </summary>
        private void NetworkStreamWrite(byte[] messageComplete, OneSocketInfo socketInfo)
        {
            try
            {
                DateTime Begin = DateTime.Now;

                lock (SocketRecoverControl)
                {
                    if (this.networkStream == null)
                    {
                        if (this.SpecialChannel == null)
                        {
                            RecoverConnection(socketInfo);
                            return;
                        }
                        this.networkStream = this.SpecialChannel.GetStream();
                        this.networkStream.WriteTimeout = 3000;
                        this.bufferedNetworkStream = new BufferedStream(networkStream, OneSocket.NetworkBufferSize);
                    }
                }
                // lockTaken must start false. TryEnter makes one attempt without waiting and sets
                // the flag only if it acquired the lock, and the finally releases the lock only in
                // that case.
                bool lockTaken = false;
                try
                {
                    // Buffer writing optimization consists in buffer the write of
                    // Concurrent bursts and avoid unnecessary network stream flushs:
                    // Make the current thread queue the messages on flush queue
                    Monitor.TryEnter(FlushBufferControl, ref lockTaken);
                    FlushQueue.Enqueue(new Tuple<byte[], OneSocketInfo>(messageComplete, socketInfo));
                    // If the current thread holds the lock, it must deal with the queue:
                    // Otherwise, we deal with the queue in order of of arrival timestamps
                    // and we write in the bufferd netbuork stream
                    if (!lockTaken) return;

                    DateTime queueStart = DateTime.Now;
                    Tuple<byte[], OneSocketInfo> queuedTuple;

                    // The holder drains every frame present, including frames other threads
                    // enqueue while it is writing. For example, if threads enqueue A, B and C
                    // before this loop ends, the winner writes A, B and C in dequeue order and
                    // flushes once, while the other two have already returned.
                    while (FlushQueue.TryDequeue(out queuedTuple))
                    {
                        messageComplete = queuedTuple.Item1;
                        socketInfo = queuedTuple.Item2;
                        SendMessage(messageComplete);
                    }

                    // Pushes the buffered frames to the socket; the 3000 ms WriteTimeout on
                    // networkStream bounds how long the underlying write can block.
                    this.bufferedNetworkStream.Flush();

                    // The timer is created once per stream, with the current BufferedStream as its
                    // state, and is re-armed for a single 50 ms shot after every drain. Terminate
                    // disposes it, so a new connection gets a new timer bound to the new stream.
                    if (flushBufferedNetworkStream == null)
                        flushBufferedNetworkStream =
                            new Timer((o) => OneSocketSender.FireAndForget(new Action<BufferedStream, OneSocketInfo>(FlushStream), new object[] { (BufferedStream)o, socketInfo }), bufferedNetworkStream, 50, Timeout.Infinite);
                    else
                        flushBufferedNetworkStream.Change(50, Timeout.Infinite);
                }

                finally
                {
                    if (lockTaken) Monitor.Exit(FlushBufferControl);
                }
            }
            catch (Exception sendException)
            {
                try
                {
                    OneSocket.WriteAll(Level.WARN, "OneSocket - ", socketInfo.ToString(), " - ", sendException.ToString());
                }
                catch { }
                this.RecoverConnection(socketInfo);
            }
        }

        /// <summary>
        /// Frame layout: the protocol name (ProtocolNameLength bytes), one byte with value 1, the
        /// payload length as 4 bytes in BitConverter (machine) byte order, then the payload. For
        /// example, a 1000-byte payload gets length bytes E8 03 00 00 on a little-endian machine.
        /// Callers hold FlushBufferControl, so the four writes of one frame stay together.
        /// </summary>
        private void SendMessage(byte[] message)
        {
            this.bufferedNetworkStream.Write(OneSocket.ProtocolName, 0, OneSocket.ProtocolNameLength);
            this.bufferedNetworkStream.Write(new byte[] { (byte)1 }, 0, 1);
            this.bufferedNetworkStream.Write(BitConverter.GetBytes(message.Length), 0, 4);
            this.bufferedNetworkStream.Write(message, 0, message.Length);
        }

        /// <summary>
        /// Timer-driven drain. If another thread holds FlushBufferControl, that thread handles the
        /// queue and this returns. Otherwise it writes every queued frame and flushes the stream it
        /// was given. A write error triggers RecoverConnection for the last dequeued message and
        /// the flush is still attempted; a flush error is only logged.
        /// </summary>
        private void FlushStream(BufferedStream stream, OneSocketInfo socketInfo)
        {
            byte[] message;
            bool lockTaken = false;
            try
            {
                // There is another thread at work, there's nothing to do here
                Monitor.TryEnter(FlushBufferControl, ref lockTaken);
                if (!lockTaken) return;

                DateTime queueStart = DateTime.Now;

                try
                {
                    Tuple<byte[], OneSocketInfo> queuedTuple;
                    while (FlushQueue.TryDequeue(out queuedTuple))
                    {
                        message = queuedTuple.Item1;
                        socketInfo = queuedTuple.Item2;

                        this.SendMessage(message);
                    }
                }
                catch (Exception e)
                {
                    try
                    {
                        OneSocket.WriteAll(Level.WARN, "OneSocket - ", socketInfo.ToString(), " - ", e.ToString());
                    }
                    catch { }
                    RecoverConnection(socketInfo);
                }
                stream.Flush();
            }
            catch (Exception e)
            {
                try { OneSocket.WriteAll(Level.WARN, "OneSocket - ", socketInfo.ToString(), " - ", e.ToString()); }
                catch { }
            }
            finally
            {
                if (lockTaken) Monitor.Exit(FlushBufferControl);
            }
        }

        /// <summary>
        /// Connects with a bounded wait: BeginConnect, then up to CONNECT_TIMEOUT (5000 ms) on the
        /// wait handle. If the connect has not completed by then, ConnectOperationFailed is thrown;
        /// EndConnect rethrows any socket error. A local port listed in OneSocket.ReservedPorts is
        /// rejected with CannotUseReservedPort.
        /// </summary>
        protected virtual TcpClient StartConnection()
        {
            TcpClient newClient = new TcpClient(this.EndPoint.AddressFamily);
            IAsyncResult connAsyncResult = newClient.BeginConnect(this.EndPoint.Address, this.EndPoint.Port, null, null);
            if (!connAsyncResult.AsyncWaitHandle.WaitOne(CONNECT_TIMEOUT))
            {
                throw new OneSocketException(OneSocketExceptionType.ConnectOperationFailed);
            }
            newClient.EndConnect(connAsyncResult);

            IPEndPoint from = newClient.Client.LocalEndPoint as IPEndPoint;

            if (from != null && OneSocket.ReservedPorts.Contains(from.Port))
            {
                throw new OneSocketException(OneSocketExceptionType.CannotUseReservedPort);
            }

            // Created only when missing. Terminate nulls it, so after each recovery the new
            // connection gets a fresh detection timer.
            if (DisconnectDetectionTimer == null)
            {
                DisconnectDetectionTimer = new Timer(DisconnectDetection, null, CONNECT_TIMEOUT, CONNECT_TIMEOUT);
            }

            return newClient;
        }

        /// <summary>
        /// Called after any connect or write failure. Without RecoverConnectionIfLost, the sender
        /// is disposed and the message is not kept. Otherwise the message joins SpecialChannelQueue
        /// and, if no recovery is running, RecoveringHandler is told and recoverTimer fires Recover
        /// once, immediately (due time 0, no period). Further failures during recovery only add to
        /// the queue.
        /// </summary>
        private void RecoverConnection(OneSocketInfo info)
        {
            try
            {
                if (!this.RecoverConnectionIfLost)
                {
                    this.Dispose();
                    return;
                }

                OneSocket.WriteAll(Level.INFO, "OneSocket - Start recovering connection to ", this.EndPoint.ToString());
                lock (this.SocketRecoverControl)
                {
                    // Add the member in queue but not while it have been distributed in Recover method.
                    if (info != null)
                        this.SpecialChannelQueue.Add(info);

                    if (recoverTimer == null)
                    {
                        if (OneSocket.RecoveringHandler != null)
                        {
                            try
                            {
                                OneSocket.RecoveringHandler(this.ToEntity);
                            }
                            catch (Exception eRecovering)
                            {
                                OneSocket.WriteAll(Level.WARN,
                                    "OneSocket - RecoveringHandler ToEntity:", this.ToEntity.ToString(), " Ex:",
                                    eRecovering.ToString());
                            }
                        }
                        recoverTimer = new Timer(Recover, null, 0, Timeout.Infinite);
                    }
                }
            }
            catch (Exception recoverException)
            {
                OneSocket.WriteAll(Level.WARN, "OneSocket - Recover exception: ", recoverException.ToString());
            }
        }

        /// <summary>
        /// Runs on recoverTimer. It closes the old connection but keeps the queue, takes this
        /// endpoint out of its group, reconnects, then settles the queue. Movable messages
        /// (CanSendToOther) go to group.Distribute and leave the queue only if it returns true;
        /// everything left is resent through SendRequest. The queue is settled even when
        /// reconnecting fails.
        /// </summary>
        private void Recover(object dummy)
        {
            try
            {
                this.Terminate(false);

                // The group is looked up by this endpoint's address family and ToEntity; the cast
                // throws InvalidCastException if ConnectInternal returns another sender type.
                AbsOneSocketServerGroupSender group = (AbsOneSocketServerGroupSender)OneSocketSender.ConnectInternal(this.EndPoint.AddressFamily.ToIPVersion(), this.ToEntity);
                group.RemoveConnection(this.EndPoint);

                try
                {
                    // Close ("terminate") the current connection
                    // And try to recover the connection
                    TcpClient newClient;
                    try
                    {
                        newClient = this.StartConnection();
                    }
                    catch
                    {
                        // Because current thread is recovertimer
                        // Change may sound disabled
                        // Leverage period changing for a period we are sure to go far beyond
                        recoverTimer.Change(2000, Timeout.Infinite);
                        // The rethrow skips the success path and is logged by the catch below.
                        // recoverTimer stays set, so SendRequest keeps queuing and Recover runs
                        // again after 2000 ms. For example, a refused connection retries about
                        // every 2 s, while a host that never answers takes 5 s to time out plus 2
                        // s.
                        throw;
                    }


                    lock (SocketRecoverControl)
                    {
                        // Setting the channel and clearing recoverTimer under the same lock lets
                        // the next SendRequest skip the queue. networkStream is still null from
                        // Terminate, so NetworkStreamWrite builds new streams on this client.
                        this.SpecialChannel = newClient;
                        // New client can send member now.
                        // Stop recovering timer
                        recoverTimer.Dispose();
                        recoverTimer = null;
                    }

                    OneSocket.WriteAll(Level.VERBOSE, "OneSocket - Recovered connection to ", this.EndPoint.ToString());

                    // The endpoint is added back only after a successful reconnect; after a
                    // failure it stays out of the group until a later Recover succeeds.
                    group.AddConnection(this.EndPoint);

                    if (OneSocket.RecoveredHandler != null)
                    {
                        try
                        {
                            OneSocket.RecoveredHandler(this.ToEntity);
                        }
                        catch (Exception e)
                        {
                            OneSocket.WriteAll(Level.WARN, "OneSocket - RecoveredHandler ToEntity:", this.ToEntity.ToString(), " Ex:", e.ToString());
                        }
                    }
                }
                catch (Exception recoverException)
                {
                    OneSocket.WriteAll(Level.WARN, "OneSocket - Recovering connection to ", this.EndPoint.ToString(), " fails.", Environment.NewLine, "Error: ", recoverException.Message);
                }

                List<OneSocketInfo> pendingRequests = new List<OneSocketInfo>();
                lock (SocketRecoverControl)
                {
                    // Send all pending request, that weren't discarted by any balancing group to take care of
                    // to its contactee
                    pendingRequests = this.SpecialChannelQueue.FindAll(socketInfo => socketInfo.CanSendToOther);
                }

                // Distribute receives only movable messages; when it returns false, they stay in
                // the queue and are resent to this endpoint below.
                if (group.Distribute(pendingRequests))
                {
                    lock (SocketRecoverControl)
                    {
                        this.SpecialChannelQueue.RemoveAll(socketInfo => socketInfo.CanSendToOther);
                    }
                }

                lock (SocketRecoverControl)
                {
                    // The queue is replaced, not cleared, and its snapshot is resent through
                    // SendRequest via FireAndForget. If the reconnect failed, recoverTimer is
                    // still set, so each resent message lands in the new queue to wait for the
                    // next attempt.
                    List<OneSocketInfo> allPendingRequests = new List<OneSocketInfo>(this.SpecialChannelQueue);
                    this.SpecialChannelQueue = new List<OneSocketInfo>();
                    OneSocketSender.FireAndForget(new Action<List<OneSocketInfo>>(SendAllPendingRequests), new object[] { allPendingRequests });
                }
            }
            catch (Exception drasticException)
            {
                OneSocket.WriteAll(Level.WARN, "OneSocket - Recovering connection to ", this.EndPoint == null ? "NULL" : this.EndPoint.ToString(), " failed drastically.", Environment.NewLine, "Error: ", drasticException.Message);
            }
        }

        /// <summary>
        /// Resends in list order. Each message goes through all of SendRequest's checks again, so
        /// an expired message is dropped or aborted at this point.
        /// </summary>
        private void SendAllPendingRequests(List<OneSocketInfo> pendingRequests)
        {
            foreach (OneSocketInfo request in pendingRequests)
            {
                this.SendRequest(request);
            }
        }

        /// <summary>
        /// Wraps the result with requestID into a response and sends it like any other message;
        /// EnqueueExceptionResponse below does the same with an exception as the payload.
        /// </summary>
        public void EnqueueResponse(int requestID, object result)
        {
            OneSocketSender.FireAndForget(
                new SendRequestDelegate(this.SendRequest),
                new object[] { new OneSocketResponseInfo(requestID, result) });
        }

        public void EnqueueExceptionResponse(int requestID, Exception e)
        {
            OneSocketSender.FireAndForget(
                new SendRequestDelegate(this.SendRequest),
                new object[] { new OneSocketResponseInfo(requestID, e) });
        }

        /// <summary>
        /// Serializes the whole object graph of the message. Every type reachable from it,
        /// including request parameters and results, must be serializable or Serialize throws,
        /// which SendRequest turns into an abort for a sync request.
        /// </summary>
        private static byte[] SerializeMember(OneSocketInfo obj)
        {
            var formatt = new BinaryFormatter();
            using (var ms = new MemoryStream())
            {
                formatt.Serialize(ms, obj);
                return ms.ToArray();
            }
        }

        /// <summary>
        /// Builds and sends one remote call. The id depends on the mode: sync registers a waiter,
        /// async with a callback registers the callback with syncTimeout, and fire-and-forget uses
        /// -1. A sync call sends on the caller's thread, then waits through GetSyncRequestResult
        /// with syncTimeout; every other call returns null at once.
        /// </summary>
        public object EnqueueRequest(bool canSendToOther, bool sync, int syncTimeout, string remoteObjectID, AsyncCallback callBack, object state, string type, string methodName, params object[] parameters)
        {
            int requestId = -1;
            if (sync)
                requestId = OneSocketSender.CreateSyncRequest();
            else if (callBack != null)
                requestId = OneSocketSender.CreateAsyncCallbackRequest(callBack, state, syncTimeout);

            // The flag after requestId is true whenever a result is expected: for sync calls, or
            // when a callback is given.
            OneSocketRequestInfo requestInfo
                = new OneSocketRequestInfo(
                    syncTimeout,
                    remoteObjectID,
                    this.ConnectionIdentifier,
                    canSendToOther,
                    OneSocketListener.EndPoint,
                    this.ToEntity,
                    requestId,
                    callBack != null || sync,
                    type,
                    methodName,
                    parameters);

            if (sync)
            {
                // Sending inline lets a serialization or expiry failure post its error response
                // before the wait begins.
                this.SendRequest(requestInfo);
            }
            else
                OneSocketSender.FireAndForget(
                    new SendRequestDelegate(this.SendRequest),
                    new object[] { requestInfo });

            if (sync)
            {
                // A -1 id from CreateSyncRequest returns null without waiting.
                if (requestId == -1)
                {
                    return null;
                }

                return OneSocketSender.GetSyncRequestResult(requestId, syncTimeout);
            }
            return null;
        }

        /// <summary>
        /// Sends an already built request on the caller's thread; no id is registered here.
        /// </summary>
        internal void EnqueueRequest(OneSocketRequestInfo info)
        {
            this.SendRequest(info);
        }

        /// <summary>
        /// Closes the connection but leaves the sender usable: every timer, stream and client is
        /// nulled, so the next SendRequest reconnects. Recover passes false to keep queued
        /// messages, and Dispose passes true to drop them. Each close has its own try, so one
        /// failure does not stop the rest.
        /// </summary>
        internal void Terminate(bool clearSpecialChannelQueue)
        {
            try
            {
                lock (SocketRecoverControl)
                {
                    if (clearSpecialChannelQueue)
                        this.SpecialChannelQueue.Clear();
                }

                if (DisconnectDetectionTimer != null)
                {
                    DisconnectDetectionTimer.Change(Timeout.Infinite, Timeout.Infinite);
                    DisconnectDetectionTimer.Dispose();
                }
            }
            catch
            {
            }
            finally
            {
                DisconnectDetectionTimer = null;
            }

            lock (SocketRecoverControl)
            {
                try
                {
                    // NetworkStream.Close(500) allows up to 500 ms for pending data to be sent
                    // before the socket closes.
                    if (this.networkStream != null)
                        this.networkStream.Close(500);
                }
                catch
                {
                }
                finally
                {
                    this.networkStream = null;
                }

                try
                {
                    if (this.bufferedNetworkStream != null)
                        this.bufferedNetworkStream.Close();
                }
                catch
                {
                }
                finally
                {
                    this.bufferedNetworkStream = null;
                }

                try
                {
                    if (this.flushBufferedNetworkStream != null)
                        this.flushBufferedNetworkStream.Dispose();
                }
                catch
                {
                }
                finally
                {
                    this.flushBufferedNetworkStream = null;
                }
                try
                {
                    if (this.SpecialChannel != null)
                        this.SpecialChannel.Close();
                }
                catch
                {
                }
                finally
                {
                    this.SpecialChannel = null;
                }
            }
        }

        /// <summary>
        /// After Terminate, a pending recovery timer is stopped, and disposed is set under the lock
        /// that SendRequest also checks it under, so no later send reconnects.
        /// </summary>
        public void Dispose()
        {
            this.Terminate(true);
            lock (SocketRecoverControl)
            {
                if (recoverTimer != null)
                {
                    recoverTimer.Change(Timeout.Infinite, Timeout.Infinite);
                    recoverTimer.Dispose();
                    recoverTimer = null;
                }

                if (flushBufferedNetworkStream != null)
                {
                    flushBufferedNetworkStream.Change(Timeout.Infinite, Timeout.Infinite);
                    flushBufferedNetworkStream.Dispose();
                    flushBufferedNetworkStream = null;
                }
                this.disposed = true;
            }
        }

        /// <summary>
        /// Sends a bare OneSocketInfo carrying the global OneSocket.ConnectionIdentifier.
        /// DisconnectDetection calls this, and a failed write of the ping starts recovery.
        /// </summary>
        public void Ping()
        {
            var msg = new OneSocketInfo(OneSocket.ConnectionIdentifier);
            OneSocketSender.FireAndForget(
                new SendRequestDelegate(this.SendRequest),
                new object[] { msg });
        }

        /// <summary>
        /// Takes the same path as Ping, carrying the command string in a
        /// OneSocketRemoteDebugCommand.
        /// </summary>
        public void DebugCommand(string command)
        {
            OneSocketInfo message = new OneSocketRemoteDebugCommand(OneSocket.ConnectionIdentifier, command);
            OneSocketSender.FireAndForget(
                new SendRequestDelegate(this.SendRequest),
                new object[] { message });
        }

        /// <summary>
        /// Every AsyncRequest overload ends in EnqueueRequest with sync false. Omitted values
        /// default to canSendToOther true, OneSocket.DefaultTimeout, no remoteObjectID and no
        /// callback.
        /// </summary>
        public void AsyncRequest(int asyncTimeout, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            EnqueueRequest(canSendToOther, false, asyncTimeout, null, null, null, type, methodName, parameters);
        }

        public void AsyncRequest(bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            EnqueueRequest(canSendToOther, false, OneSocket.DefaultTimeout, null, null, null, type, methodName, parameters);
        }

        public void AsyncRequest(string type, string methodName, params object[] parameters)
        {
            AsyncRequest(true, type, methodName, parameters);
        }

        /// <summary>
        /// Here syncTimeout becomes the timeout of an asynchronous send.
        /// </summary>
        public void AsyncRequest(int syncTimeout, string type, string methodName, params object[] parameters)
        {
            AsyncRequest(syncTimeout, true, type, methodName, parameters);
        }

        public void AsyncRequest(int syncTimeout, string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            AsyncRequest(syncTimeout, remoteObjectID, (AsyncCallback)null, null, type, methodName, parameters);
        }

        public void AsyncRequest(string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            AsyncRequest(OneSocket.DefaultTimeout, remoteObjectID, type, methodName, parameters);
        }

        public void AsyncRequest(int syncTimeout, AsyncCallback callback, object state, string type, string methodName,
            params object[] parameters)
        {
            AsyncRequest(syncTimeout, null, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(bool canSendToOther, int asyncTimeout, AsyncCallback callback, object state, string type, string methodName,
           params object[] parameters)
        {
            EnqueueRequest(canSendToOther, false, asyncTimeout, null, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(AsyncCallback callback, object state, string type, string methodName,
            params object[] parameters)
        {
            AsyncRequest(OneSocket.DefaultTimeout, null, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(int syncTimeout, string remoteObjectID, AsyncCallback callback, object state, string type,
            string methodName, params object[] parameters)
        {
            AsyncRequest(true, syncTimeout, remoteObjectID, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(bool canSendToOther, int syncTimeout, string remoteObjectID, AsyncCallback callback, object state, string type,
            string methodName, params object[] parameters)
        {
            EnqueueRequest(canSendToOther, false, syncTimeout, remoteObjectID, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(string remoteObjectID, AsyncCallback callback, object state, string type,
            string methodName, params object[] parameters)
        {
            AsyncRequest(OneSocket.DefaultTimeout, remoteObjectID, callback, state, type, methodName, parameters);
        }


        /// <summary>
        /// Reports this sender's EndPoint through the ref parameter, then sends with the defaults.
        /// </summary>
        public void AsyncRequest(ref IPEndPoint endpoint, string type, string methodName, params object[] parameters)
        {
            endpoint = this.EndPoint;
            AsyncRequest(type, methodName, parameters);
        }

        /// <summary>
        /// Every SyncRequest overload waits through EnqueueRequest with sync true. The timeout
        /// defaults to OneSocket.DefaultTimeout, and canSendToOther defaults to true.
        /// </summary>
        public object SyncRequest(string type, string methodName, params object[] parameters)
        {
            return SyncRequest(true, type, methodName, parameters);
        }

        public object SyncRequest(bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            return EnqueueRequest(canSendToOther, true, OneSocket.DefaultTimeout, null, null, null, type, methodName, parameters);
        }

        public object SyncRequest(int timeout, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            return EnqueueRequest(canSendToOther, true, timeout, null, null, null, type, methodName, parameters);
        }

        public object SyncRequest(string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            return SyncRequest(OneSocket.DefaultTimeout, remoteObjectID, type, methodName, parameters);
        }
        public object SyncRequest(int timeout, string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            return EnqueueRequest(true, true, timeout, remoteObjectID, null, null, type, methodName, parameters);
        }

        /// <summary>
        /// On this single-endpoint sender, a broadcast is one async request with the callback, the
        /// default timeout and canSendToOther true.
        /// </summary>
        public void AsyncBroadcastRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            AsyncRequest(callback, state, type, methodName, parameters);
        }

        public delegate void SendRequestDelegate(OneSocketInfo info);

        /// <summary>
        /// Overwrites HealthScore, which starts at 100.
        /// </summary>
        public void SetHealth(byte health)
        {
            HealthScore = health;
        }

        /// <summary>
        /// Set once by the constructor with the scope ID removed; used for connecting, logging and
        /// the group's add and remove calls.
        /// </summary>
        public IPEndPoint EndPoint;
        public IPVersion IPVersion;
        /// <summary>
        /// The live TcpClient; null before the first connect and after Terminate. SendRequest,
        /// Recover and Terminate change it only under SocketRecoverControl.
        /// </summary>
        public TcpClient SpecialChannel;
        /// <summary>
        /// Messages held back while recovering. Recover replaces it with a new list, so holders of
        /// the old list see no further additions.
        /// </summary>
        public List<OneSocketInfo> SpecialChannelQueue;
        public EntityType ToEntity;
        /// <summary>
        /// Non-null while a recovery is pending or running: set in RecoverConnection, and nulled
        /// after a successful reconnect or by Dispose.
        /// </summary>
        private Timer recoverTimer = null;
        public int HealthScore = 100;
    }
}
