/*
 * Accepts TCP connections on optional IPv4 and IPv6 endpoints, reads length-prefixed, LZ4-wrapped,
 * binary-serialized messages, and turns requests into reflective method calls on registered
 * handlers, sending sync results back through OneSocketSender. Each accepted socket starts with an
 * asynchronous receive of the protocol name. Its first message then decides whether the connection
 * keeps a dedicated reading thread or joins a shared set that one agent thread watches with
 * Socket.Select. Decoded requests run on the FireAndForget delegate. If no handler is registered
 * yet, they wait in a static queue that RegisterWellknowns and RegisterConnectionHandler drain. A
 * static singleton created by Init owns the listener threads, and Terminate disposes it.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Data;
using System.Runtime.Serialization.Formatters.Binary;
using System.Collections.Generic;
using System.Linq;
using System.Xml.XPath;
using System.Xml.Xsl;
using System.Threading.Tasks;
using System.Reflection;
using Dortarix.Tools.Trace;
using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using static Dortarix.QuareVex.General.ThreadPool.WorkDispatcher;
using LZ4;
using System.Collections.Concurrent;

namespace Dortarix.QuareVex.General.OneSocket
{
    /// <summary>
    /// Two kinds of instance exist. The singleton from Init listens and answers sync requests at
    /// the endpoint carried in the request. Instances built around one already-open TcpClient
    /// answer on that socket's remote endpoint.
    /// </summary>
    public class OneSocketListener : IDisposable
    {
        #region statics

        /// <summary>
        /// Keyed by ObjectID, and every access locks the dictionary itself. Requests carrying a
        /// RemoteObjectID are routed to these objects instead of to the well-known handlers.
        /// </summary>
        private static Dictionary<string,OneSocketRemoteObject> RemoteObjectHandlers = new Dictionary<string,OneSocketRemoteObject>();
        /// <summary>
        /// Holds requests that arrived while no handler was registered, each with the connection it
        /// came from, until ProcessPendingRequests drains them.
        /// </summary>
        private static ConcurrentQueue<KeyValuePair<OneSocketRequestInfo, OneSocketListener.ConnectionInfo>> RequestInfoQueue = new ConcurrentQueue<KeyValuePair<OneSocketRequestInfo, OneSocketListener.ConnectionInfo>>();
        /// <summary>
        /// Set by Init on every call and read back by GetEndPoint; null means that address family
        /// is not listened on.
        /// </summary>
        public static IPEndPoint IPv4EndPoint;
        public static IPEndPoint IPv6EndPoint;

        /// <summary>
        /// Maps a request's target EntityType to the object whose method is invoked. When set, it
        /// takes precedence over ConnectionHandler for requests without a RemoteObjectID.
        /// </summary>
        private static Dictionary<EntityType, object> WellKnownsHandler;
        /// <summary>
        /// Fallback target for requests without a RemoteObjectID, used only while WellKnownsHandler
        /// is null.
        /// </summary>
        private static object ConnectionHandler;

        #endregion

        #region Fields

        private TcpListener listenerV4;
        private TcpListener listenerV6;

        /// <summary>
        /// Set by Dispose. The accept, dedicated-read and agent loops check it, and ReadBuffer uses
        /// it to log read failures during shutdown at information level instead of error level.
        /// </summary>
        private bool toExit;

        /// <summary>
        /// True only for instances built around an existing TcpClient; SendSyncResponse then
        /// replies to the socket's remote endpoint instead of the endpoint carried in the request.
        /// </summary>
        private bool sendResponseToRequestSocket;

        /// <summary>
        /// Passed to OneSocketSender.Connect when replying; it stays -1 in the singleton.
        /// </summary>
        private int fromEntityType = -1;

        /// <summary>
        /// Runs a delegate with its arguments on another thread; every hand-off of received data
        /// and request processing goes through it.
        /// </summary>
        private OneSocket.FireAndForgetDelegate FireAndForget;

        #endregion

        #region Init/Terminate

        /// <summary>
        /// Only one listening instance exists; Init creates it once and Terminate disposes and
        /// clears it.
        /// </summary>
        private static OneSocketListener instance;

        public static void Init(IPEndPoint endPointIPv4, IPEndPoint endPointIPv6, OneSocket.FireAndForgetDelegate fireAndForget)
        {
            // The endpoints are replaced on each call even when the instance already exists, so a
            // second Init changes what GetEndPoint reports without rebinding any socket.
            IPv4EndPoint = endPointIPv4;
            IPv6EndPoint = endPointIPv6;

            if (instance == null)
            {
                instance = new OneSocketListener(fireAndForget);
            }
        }

        public static void Terminate(){
            if (instance != null)
            {
                instance.Dispose();
                instance = null;
            }
        }
        
        #endregion
        
        #region Constructor

        /// <summary>
        /// Accept-loop threads, one per configured endpoint; Dispose joins them.
        /// </summary>
        List<Thread> listenerThreads = new List<Thread>();

        /// <summary>
        /// Connections accepted by ListenerHandler, locked on the set itself; TerminateClient
        /// removes entries and Dispose empties it.
        /// </summary>
        HashSet<ConnectionInfo> ClientConnections = new HashSet<ConnectionInfo>();
        /// <summary>
        /// Sockets idle between messages, which the agent thread watches with Select. A socket is
        /// removed while its message is read and re-added afterwards, so two threads never read it
        /// at once.
        /// </summary>
        ConcurrentDictionary<Socket, ConnectionInfo> WaitForMessagesToRead = new ConcurrentDictionary<Socket,ConnectionInfo>();
        /// <summary>
        /// Threads running HandleClientCommDedicated, one per dedicated connection.
        /// </summary>
        HashSet<Thread> DedicatedThreads = new HashSet<Thread>();
        /// <summary>
        /// Started lazily by the first connection that asks for shared reading, then kept for the
        /// lifetime of the instance.
        /// </summary>
        Thread AgentThread;
        

        /// <summary>
        /// Per-connection state, passed as the async state of the first receive and then between
        /// the reading threads.
        /// </summary>
        public class ConnectionInfo
        {
            public TcpClient client;
            public NetworkStream networkStream;
            /// <summary>
            /// Reused across messages and grown only when a larger one arrives, so it can be longer
            /// than the current message.
            /// </summary>
            public byte[] messageBuffer;
            /// <summary>
            /// Counts consecutive zero-byte receives in HandleClientCommAsync; any successful
            /// receive resets it.
            /// </summary>
            public int NoBytesTries { get; set; }
            
            /// <summary>
            /// Receives the protocol name that precedes every message; IsProtocolValid zeroes it
            /// after each check.
            /// </summary>
            public byte[] protocolBuffer = new byte[OneSocket.ProtocolNameLength];
            /// <summary>
            /// Receives the Int32 length prefix that is decoded with BitConverter.
            /// </summary>
            public byte[] messageSizeBuffer = new byte[4];
            
            /// <summary>
            /// Filled by ReadAndProcess on the first message, and used in logs and when removing a
            /// two-way connection.
            /// </summary>
            public string remoteEndPointStr;
            /// <summary>
            /// Set once, from the first ping or request that carries one. A non-null value makes
            /// TerminateClient drop the two-way connection instead of touching DedicatedThreads.
            /// </summary>
            public string connectionID;

            /// <summary>
            /// Starts true, so a connection gets its own thread unless its first message sets
            /// DedicatedThread to false. Later messages update the field, but HandleClientCommAsync
            /// makes the choice only once.
            /// </summary>
            public bool dedicatedThread = true;

        }

        /// <summary>
        /// Wraps one already-open TcpClient and starts the first asynchronous receive of the
        /// protocol name; on failure it closes the client and logs. The connection is not added to
        /// ClientConnections, so Dispose does not close it.
        /// </summary>
        public OneSocketListener(EntityType fromEntityType, TcpClient tcpClient, OneSocket.FireAndForgetDelegate fireAndForget)
        {
            this.fromEntityType = (int)fromEntityType;

            this.FireAndForget = fireAndForget;

            sendResponseToRequestSocket = true;

            try
            {
                ConnectionInfo newInfo = new ConnectionInfo();
                newInfo.client = tcpClient;
                tcpClient.Client.BeginReceive(newInfo.protocolBuffer, 0, newInfo.protocolBuffer.Length, SocketFlags.None, new AsyncCallback(HandleClientComm), newInfo);
            }
            catch (Exception e)
            {
                try
                {
                    if (tcpClient != null)
                        tcpClient.Close();
                }
                catch (Exception )
                {
                    //EMPTY
                }

                OneSocket.WriteAll(Level.INFORMATION, "OneSocket - Connection Closed: ", (e.InnerException == null) ? e.Message : e.ToString()); 
            }
        }

        /// <summary>
        /// Creates the singleton's listeners, with one thread per configured endpoint, each running
        /// ListenerHandler on its own TcpListener.
        /// </summary>
        private OneSocketListener(OneSocket.FireAndForgetDelegate fireAndForget)
        {
            sendResponseToRequestSocket = false;

            FireAndForget = fireAndForget;

            if (IPv4EndPoint != null)
            {
                listenerV4 = new TcpListener(IPv4EndPoint);
                Thread t = new Thread(ListenerHandler);
                t.Start(listenerV4);
                listenerThreads.Add(t);
            }

            if (IPv6EndPoint != null)
            {
                listenerV6 = new TcpListener(IPv6EndPoint);
                Thread t = new Thread(ListenerHandler);
                t.Start(listenerV6);
                listenerThreads.Add(t);
            }
        }

        /// <summary>
        /// Replacing the handler map also replays the requests that were queued while no handler
        /// existed.
        /// </summary>
        public static void RegisterWellknowns(Dictionary<EntityType, object> handler)
        {
            WellKnownsHandler = handler;
            ProcessPendingRequests();
        }

        /// <summary>
        /// Starts at most ten pool tasks that all drain the same queue. For example, 25 queued
        /// requests give 10 tasks, 3 give 3, and an empty queue gives none. Without an instance
        /// nothing runs, and the requests stay queued until a later registration.
        /// </summary>
        private static void ProcessPendingRequests() {
            if (instance != null)
            {
                int batchCount = Math.Min(RequestInfoQueue.Count, 10);
                OneSocket.WriteAll(Level.DEBUG, ">> Process pending requests. Count: ", RequestInfoQueue.Count.ToString(), ", BatchCount:", batchCount.ToString());
                for (int i = 0; i < batchCount; i++)
                {
                    instance.FireAndForget(new ProcessPendingRequestsBatchDelegate(ProcessPendingRequestsBatch), i);
                }
                OneSocket.WriteAll(Level.DEBUG, "<< Process pending requests");
            }
        }

        delegate void InvokeDelegate();

        delegate void ProcessPendingRequestsBatchDelegate(int batchNumber);
        /// <summary>
        /// Keeps dequeuing until the shared queue is empty, so batches finish in any order and each
        /// request is handled by exactly one of them. Requests are replayed through the singleton,
        /// whichever listener queued them. A failure is logged without stopping the batch.
        /// </summary>
        private static void ProcessPendingRequestsBatch(int batchNumber)
        {
            OneSocket.WriteAll(Level.DEBUG, ">> Process pending requests. Batch number: ", batchNumber.ToString());
            KeyValuePair<OneSocketRequestInfo, ConnectionInfo> ele;
            while (RequestInfoQueue.TryDequeue(out ele))
            {
                try
                {
                    instance.ProcessReadObject(ele.Key, ele.Value);
                }
                catch (Exception e)
                {
                    OneSocket.WriteAll(Level.ERROR, "Process pending requests. Ex: ", e.ToString());
                }
            }
            OneSocket.WriteAll(Level.DEBUG, "<< Process pending requests. Batch number: ", batchNumber.ToString());
        }

        public static void RegisterConnectionHandler(object handler)
        {
            ConnectionHandler = handler;
            ProcessPendingRequests();
        }

        /// <summary>
        /// True once either kind of handler is registered; ProcessReadObject queues a request only
        /// when no handler was found and this returns false.
        /// </summary>
        public static bool HasHandler()
        {
            return WellKnownsHandler != null || ConnectionHandler != null;
        }


        /// <summary>
        /// The order matters. The flag is set first so the loops stop, and the listeners are
        /// stopped so blocked accepts fail. Then the accept threads, the client connections and the
        /// dedicated threads are shut down in turn.
        /// </summary>
        public void Dispose()
        {
            toExit = true;

            //Stop the socket

            if (listenerV4 != null)
            {
                try
                {
                    // Stopping the listener makes a blocked AcceptTcpClient throw, which
                    // ListenerHandler treats as a normal stop when the error code is Interrupted.
                    listenerV4.Stop();
                }
                catch { }
                finally
                {
                    listenerV4 = null;
                }
            }

            if (listenerV6 != null)
            {
                try
                {
                    listenerV6.Stop();
                }
                catch { }
                finally
                {
                    listenerV6 = null;
                }
            }

            //Force Stop all threads
            foreach (Thread thread in listenerThreads)
                if (!thread.Join(1000))
                    thread.Abort();

            listenerThreads.Clear();


            //Stop the clients connections
            ConnectionInfo info; 
            // Takes one connection at a time under the lock and terminates it outside the lock,
            // because TerminateClient itself locks the set and removes the entry. The loop ends
            // when the set is empty.
            do
            { 
                lock(ClientConnections)
                {
                    if (ClientConnections.Count == 0){
                        info = null;
                    } else {
                        info = ClientConnections.First();
                    }
                    
                }
                if (info != null) {
                    TerminateClient(info, new OneSocketException(OneSocketExceptionType.ProgramTermination));
                }
            }while(info != null);
            
            
            // Dedicated threads normally end once their sockets are closed above; any thread still
            // running after one second is aborted.
            lock (DedicatedThreads)
            {
                foreach (Thread thread in DedicatedThreads)
                    try
                    {
                        if (!thread.Join(1000))
                            thread.Abort();
                    }
                    catch { }

                DedicatedThreads.Clear();
            }
        }

        #endregion

        #region Thread Handler (Listener)
        
        /// <summary>
        /// Accept loop for one listener. Each client gets a ConnectionInfo, is recorded in
        /// ClientConnections and starts an asynchronous receive of the protocol name.
        /// </summary>
        private void ListenerHandler(object args)
        {
            TcpListener listener = (TcpListener)args;
            string localEndPointStr = "Unknown";
            try
            {
                localEndPointStr = listener.LocalEndpoint.ToString();
                listener.Start();
                while (!toExit)
                {
                    // Blocks until a client connects or the listener is stopped.
                    TcpClient client = listener.AcceptTcpClient();
                    
                    ConnectionInfo info = new ConnectionInfo();
                    info.client = client;

                    lock (ClientConnections)
                    {
                        ClientConnections.Add(info);
                    }

                    try
                    {
                        // Only the protocol name is read asynchronously; ReadAndProcess reads the
                        // rest of the first message synchronously.
                        client.Client.BeginReceive(info.protocolBuffer, 0, info.protocolBuffer.Length, SocketFlags.None, new AsyncCallback(HandleClientComm), info);
                    }
                    catch (Exception ex)
                    {
                        OneSocket.WriteAll(Level.ERROR, "OneSocket - New connection fails ", ex.ToString());
                        TerminateClient(info, ex);
                    }
                }
            }
            catch (SocketException socketEx)
            {
                SocketError cod = socketEx.SocketErrorCode;
                // Interrupted is the stop caused by Dispose, so it is logged at information level,
                // and the finally block still stops the listener.
                if (cod == SocketError.Interrupted)
                {
                    OneSocket.WriteAll(Level.INFORMATION, "OneSocket - Stop accept new tcp clients (", localEndPointStr, ")");
                    return;
                }
                else
                    OneSocket.WriteAll(Level.ERROR, "OneSocket - ListenerHandler exception (", cod.ToString(), "): ", socketEx.Message);
            }
            catch (Exception ex)
            {
                OneSocket.WriteAll(Level.ERROR, "OneSocket - ListenerHandler exception! ", ex.ToString());
            }
            finally
            {
                try
                {
                    listener.Stop();
                }
                catch (Exception )
                {
                    //EMPTY
                }
            }
        }

        /// <summary>
        /// Reads one message body after the protocol name. First comes a one-byte read, then the
        /// four-byte size into the same buffer from offset zero, then exactly that many bytes into
        /// messageBuffer, each with a three-second timeout. Returns the body length, or 0 on any
        /// failed read or rejected size.
        /// </summary>
        private int GetMessage(ConnectionInfo info, out bool zipped)
        {
            zipped = true;

            if (ReadBuffer(info.remoteEndPointStr, info.networkStream, info.messageSizeBuffer, 1, 3000) == 0)
                return 0;

            if (ReadBuffer(info.remoteEndPointStr, info.networkStream, info.messageSizeBuffer, 4, 3000) == 0)
                return 0;

            //Get the lenght of the next message
            Int32 messageSize = BitConverter.ToInt32(info.messageSizeBuffer, 0);

            // Sizes above 8192 bytes are only logged; the message is still read.
            if (messageSize > 8192)
            {
                OneSocket.WriteAll(Level.VERBOSE, "This message is big... size:", messageSize.ToString(), " origin:", info.remoteEndPointStr, " dest:", fromEntityType.ToString());
            }

            /*
             * Limit the message size to 100 Megabytes
             */
            if (messageSize > 1024 * 1024 * 100)
            {
                // The limit is 104,857,600 bytes. The four size bytes are logged as bit strings;
                // for example, bytes 0, 0, 0, 255 become 00000000 00000000 00000000 11111111.
                string strBit = string.Empty;
                foreach (byte el in info.messageSizeBuffer)
                    strBit += Convert.ToString(el, 2).PadLeft(8, '0') + " ";

                OneSocket.WriteAll(Level.ERROR, "Message too big => discarded! Size:", messageSize.ToString(), " origin:", info.remoteEndPointStr, " dest:", fromEntityType.ToString(), " binaryRep:", strBit);
                return 0;
            }

            //Maximize the performance recycling the buffer instead of allocating every time;
            if (info.messageBuffer == null || info.messageBuffer.Length < messageSize)
                info.messageBuffer = new byte[messageSize];

            // A size of zero makes ReadBuffer return 0 at once, so ReadAndProcess treats an empty
            // body as an invalid message.
            return ReadBuffer(info.remoteEndPointStr, info.networkStream, info.messageBuffer, messageSize, 3000);
        }

        /// <summary>
        /// Loops until exactly totalReadBuffer bytes are in the buffer, because one Read may return
        /// fewer. A read exception or a closed peer ends in a 0 return. Callers therefore see only
        /// the full count or 0, and they raise their own exception on 0.
        /// </summary>
        private int ReadBuffer(string remoteEndPoint, NetworkStream clientStream, byte[] messageSizeBinary, int totalReadBuffer, int timeout)
        {
            try
            {

                int totalRead = 0;

                while (totalRead < totalReadBuffer)
                {
                    int bytesRead = 0;
                    try
                    {
                        // Applied before each Read. A value of 3000 gives a three-second wait per
                        // Read call, while -1 and Timeout.Infinite wait without limit.
                        clientStream.ReadTimeout = timeout;
                        bytesRead = clientStream.Read(messageSizeBinary, totalRead, totalReadBuffer - totalRead);
                    }
                    catch (IOException ioex)
                    {
                        // NOTE: In some cases, the connection is closed remotelly and only the IOex is thrown (not the SocketException inside the inner exception)
                        if (toExit)
                            OneSocket.WriteAll(Level.INFORMATION, "OneSocket - Stop receive new messages from ", remoteEndPoint);
                        else
                            OneSocket.WriteAll(Level.ERROR, "OneSocket - HandleClientComm: error read the socket: ", ioex.Message);

                        //HandleClientComm has a try-catch, the client will be terminated there
                    }
                    catch (Exception ex)
                    {
                        OneSocket.WriteAll(Level.ERROR, "OneSocket - HandleClientComm: error read the socket: ", ex.Message);

                        //HandleClientComm has a try-catch, the client will be terminated there
                    }

                    // Zero means the peer closed the connection or a read exception was caught
                    // above; any partial data already read is discarded.
                    if (bytesRead <= 0)
                    {
                        if (bytesRead < 0)
                        {
                            OneSocket.WriteAll(Level.ERROR, "ReadBuffer bytesRead < 0 (", bytesRead.ToString(), ")");
                        }
                        return 0;
                    }
                    totalRead += bytesRead;
                }

                return totalRead;
            }
            catch (OutOfMemoryException oome)
            {
                OneSocket.WriteAll(Level.ERROR, "OneSocket - try read ", totalReadBuffer.ToString(), " bytes");
                throw oome;
            }
        }

        #endregion

        #region Worker Methods (HandleClientComm)

        /// <summary>
        /// Tears down one connection and can be reached from several paths. Each step null-checks
        /// and clears its resource, so a second call only repeats the removals and the log.
        /// </summary>
        private void TerminateClient(ConnectionInfo info, Exception e)
        {
            if (info == null)
                return;

            ConnectionInfo infoAux;
            if (info.client != null)
            {
                // The dictionary is keyed by the socket, so this removal must run before client is
                // closed and set to null.
                WaitForMessagesToRead.TryRemove(info.client.Client, out infoAux);
            }

            lock (ClientConnections)
            {
                ClientConnections.Remove(info);
            }

            try
            {
                if (info.networkStream != null)
                    info.networkStream.Close();
            }
            catch { }
            finally
            {
                info.networkStream = null;
            }

            try
            {
                if (info.client != null)
                    info.client.Close();
            }
            catch { }
            finally
            {
                info.client = null;
            }

            // Two-way connections are dropped from OneSocketSender. Otherwise the calling thread
            // is removed from DedicatedThreads, which matters when a dedicated loop is ending its
            // own connection.
            if (info.connectionID != null)
                OneSocketSender.RemoveTwoWayConnection(info.connectionID, info.remoteEndPointStr);
            else
            {
                lock (DedicatedThreads)
                {
                    DedicatedThreads.Remove(Thread.CurrentThread);
                }
            }

            try
            {
                OneSocket.WriteAll(Level.INFORMATION, "OneSocket - Connection Closed: ", (e.InnerException == null) ? e.Message : e.ToString(), " (", info.remoteEndPointStr??"null", ") connectionID: ", (info.connectionID??"null"));
                OneSocket.WriteAll(Level.INFORMATION, "OneSocket - ", e.ToString());
            }
            catch { }
        }

        /// <summary>
        /// Completion callback of BeginReceive. The work is passed to FireAndForget so the callback
        /// returns at once, while the blocking reads that follow run elsewhere.
        /// </summary>
        public void HandleClientComm(IAsyncResult result)
        {
            FireAndForget(new AsyncCallback(HandleClientCommAsync), result);
        }

        /// <summary>
        /// Compares the first ProtocolNameLength bytes with OneSocket.ProtocolName. The return
        /// value is fixed before the finally block clears the buffer, so the buffer is zeroed
        /// whether or not the name matched.
        /// </summary>
        bool IsProtocolValid(byte[] protocolName)
        {
            try
            {
                for (int idx = 0; idx < OneSocket.ProtocolNameLength; idx++)
                    if (protocolName[idx] != OneSocket.ProtocolName[idx])
                        return false;
                return true;
            }
            finally
            {
                //Zero because the pool factory dont zero the recycled bytes;
                for (int idx = 0; idx < OneSocket.ProtocolNameLength; idx++)
                    protocolName[idx] = 0;
            }
        }

        /// <summary>
        /// Finishes the first receive of a connection and processes its first message. It then
        /// hands the connection either to a new dedicated thread or to the agent's Select set,
        /// according to info.dedicatedThread.
        /// </summary>
        public void HandleClientCommAsync(IAsyncResult asyncResult)
        {
            ConnectionInfo info = (ConnectionInfo)asyncResult.AsyncState;

            bool exceptionOccured = false;
            try
            {
                if (!info.client.Connected)
                    throw new OneSocketException(OneSocketExceptionType.SocketNotConnected);

                if (info.networkStream == null)
                    info.networkStream = info.client.GetStream();

                SocketError err;
                Int32 bytesRead = info.client.Client.EndReceive(asyncResult, out err);

                if (err != SocketError.Success)
                    throw new OneSocketTerminateException(err);

                if (bytesRead == 0)
                {
                    // NoBytesTries starts at 0, so this throws only when the count has already
                    // passed 3.
                    if (info.NoBytesTries > 3)
                        throw new OneSocketException(OneSocketExceptionType.NoBytesToRead);

                    ++info.NoBytesTries;
                    // Returning inside the try still runs the finally block, so the connection is
                    // handed on without any message having been processed.
                    return;
                }

                info.NoBytesTries = 0;

                // A partial header is not completed here; a receive shorter than the protocol name
                // ends the connection.
                if (bytesRead != OneSocket.ProtocolNameLength)
                    throw new OneSocketException(OneSocketExceptionType.BytesReadMismatch);

                ReadAndProcess(info);
            }
            catch (Exception e)
            {
                exceptionOccured = true;
                TerminateClient(info, e);
            }
            finally
            {
                // The hand-off happens only when no exception occurred; otherwise TerminateClient
                // has already closed the connection.
                if (!exceptionOccured)
                {
                    try
                    {
                        if (info.dedicatedThread)
                        {
                            lock (DedicatedThreads)
                            {
                                // A new thread is started unless the current thread is itself in
                                // the set.
                                if (!DedicatedThreads.Contains(Thread.CurrentThread))
                                {
                                    Thread newThread = new Thread(HandleClientCommDedicated);
                                    newThread.Start(info);
                                    DedicatedThreads.Add(newThread);
                                }
                            }
                        }
                        else
                        {
                            lock (DedicatedThreads)
                            {
                                // The agent thread is created under the DedicatedThreads lock, so
                                // two connections cannot start two agent threads.
                                if (AgentThread == null)
                                {
                                    AgentThread = new Thread(HandleAgentsCommunications);
                                    AgentThread.Start();
                                }
                            }
                            WaitForMessagesToRead.TryAdd(info.client.Client, info);
                        }
                    }
                    catch (Exception e)
                    {
                        TerminateClient(info, e);
                    }
                }
            }
        }

        /// <summary>
        /// Single loop watching every non-dedicated connection. It snapshots the waiting sockets
        /// and waits up to 20 ms in Select. Sockets in error are terminated, and readable ones are
        /// dispatched to HandleSingleAgentCommunication on the pool.
        /// </summary>
        private void HandleAgentsCommunications() {

            List<Socket> checkRead = new List<Socket>();
            List<Socket> listenread = new List<Socket>();
            List<Socket> listenerror = new List<Socket>();
            while (!toExit)
            {
                try
                {
                    // A copy is taken so the live dictionary can change while Select runs. The
                    // lookups below use the copy, because entries are removed from the live
                    // dictionary before they are looked up.
                    ConcurrentDictionary<Socket, ConnectionInfo> dicInfo = new ConcurrentDictionary<Socket, ConnectionInfo>(WaitForMessagesToRead);

                    try
                    {
                        if (dicInfo.Count == 0)
                        {
                            // Avoids spinning when no connection is waiting.
                            Thread.Sleep(20);
                            continue;
                        }

                        listenread.Clear();
                        listenerror.Clear();

                        listenread.AddRange(dicInfo.Keys);
                        listenerror.AddRange(listenread);

                        // Select trims both lists to the sockets that are ready. Its timeout is in
                        // microseconds, so 20000 is 20 ms. checkRead is passed as the write list
                        // and stays empty.
                        Socket.Select(listenread, checkRead, listenerror, 20000);

                        ConnectionInfo auxInfo;
                        // Sockets reported in error are removed and closed on another thread
                        // through TerminateClient.
                        foreach (Socket srv in listenerror) {
                            WaitForMessagesToRead.TryRemove(srv, out auxInfo);
                            FireAndForget(new Action<ConnectionInfo>(c =>
                            {
                                TerminateClient(c, new Exception("Socket Error"));
                            }), dicInfo[srv]);
                        }


                        foreach (Socket socket in listenread)
                        {
                            // Removing the socket first keeps the next Select from dispatching it
                            // again while it is being read.
                            WaitForMessagesToRead.TryRemove(socket, out auxInfo);
                            FireAndForget(new Action<ConnectionInfo>(HandleSingleAgentCommunication), dicInfo[socket]);
                        }

                    }
                    catch (SocketException e)
                    {
                        OneSocket.WriteAll(Level.INFORMATION, "OneSocket - SocketException in method HandleAgentsCommunications with error code ", e.ErrorCode.ToString());

                        // After a Select failure, listed sockets that report not connected are
                        // removed and terminated; the others remain for the next pass.
                        foreach (Socket s in listenread) {
                            if (!s.Connected) {
                                WaitForMessagesToRead.TryRemove(s, out var inf);
                                FireAndForget(new Action<ConnectionInfo>(c =>
                                {
                                    TerminateClient(c, new Exception("Socket Error"));
                                }), dicInfo[s]);
                            }
                        }

                    }
                }
                catch (Exception ex)
                {
                    // Any other error is logged, and the loop continues until toExit is set.
                    OneSocket.WriteAll(Level.ERROR, "OneSocket - HandleAgentsCommunications: ", ex.ToString());
                }
            }
        }

        /// <summary>
        /// Reads one message from a socket that Select reported readable, then decides where the
        /// socket waits next.
        /// </summary>
        private void HandleSingleAgentCommunication(ConnectionInfo info)
        {
            try
            {
                if (!info.client.Connected)
                    throw new OneSocketException(OneSocketExceptionType.SocketNotConnected);

                if (info.networkStream == null)
                    info.networkStream = info.client.GetStream();

                // A timeout of -1 removes the read timeout, so this blocks until the protocol name
                // arrives or the connection fails.
                int bytesRead = ReadBuffer(info.remoteEndPointStr, info.networkStream, info.protocolBuffer, OneSocket.ProtocolNameLength, -1);

                if (bytesRead == 0)
                    throw new OneSocketException(OneSocketExceptionType.NoBytesToRead);

                if (bytesRead != OneSocket.ProtocolNameLength)
                    throw new OneSocketException(OneSocketExceptionType.BytesReadMismatch);

                ReadAndProcess(info);
                // Poll waits up to 1000 microseconds. True means more data is already there or the
                // peer closed; the next run then reads it, or fails and terminates the connection.
                // Otherwise the socket goes back to the agent's Select set.
                if (info.client.Client.Poll(1000, SelectMode.SelectRead))
                {
                    FireAndForget(new Action<ConnectionInfo>(HandleSingleAgentCommunication), info);
                }
                else
                {
                    WaitForMessagesToRead.TryAdd(info.client.Client, info);
                }

            }
            catch (Exception e)
            {
                TerminateClient(info, e);
            }
        }

        /// <summary>
        /// Loop for a dedicated connection. It reads message after message, with no timeout on the
        /// protocol name, until any exception ends the connection.
        /// </summary>
        private void HandleClientCommDedicated(object state)
        {
            ConnectionInfo info = (ConnectionInfo)state;

            bool exceptionOccured = false;
            try
            {
                if (!info.client.Connected)
                    throw new OneSocketException(OneSocketExceptionType.SocketNotConnected);

                if (info.networkStream == null)
                    info.networkStream = info.client.GetStream();
            }
            catch (Exception e)
            {
                exceptionOccured = true;

                TerminateClient(info, e);
            }

            // If setup failed, exceptionOccured skips the loop, and TerminateClient has already
            // run.
            while (!exceptionOccured)
            {
                try
                {
                    int bytesRead = ReadBuffer(info.remoteEndPointStr, info.networkStream, info.protocolBuffer, OneSocket.ProtocolNameLength, timeout: Timeout.Infinite);

                    if (bytesRead == 0)
                        throw new OneSocketException(OneSocketExceptionType.NoBytesToRead);

                    if (bytesRead != OneSocket.ProtocolNameLength)
                        throw new OneSocketException(OneSocketExceptionType.BytesReadMismatch);

                    ReadAndProcess(info);
                }
                catch (Exception e)
                {
                    exceptionOccured = true;

                    TerminateClient(info, e);
                }
            }
        }

        /// <summary>
        /// Handles one message whose protocol name is already in protocolBuffer. It validates the
        /// name, reads the body, unwraps and deserializes a OneSocketInfo, and updates health and
        /// two-way state. Pings are answered inline, and everything else goes to ProcessReadObject
        /// on the pool.
        /// </summary>
        private void ReadAndProcess(ConnectionInfo info)
        {
            if (!IsProtocolValid(info.protocolBuffer))
                throw new OneSocketException(OneSocketExceptionType.InvalidProtocol);

            if (info.remoteEndPointStr == null)
            {
                // Resolved on the first message only; RemoveScopeID is applied before the endpoint
                // is turned into a string.
                info.remoteEndPointStr = ((IPEndPoint)info.client.Client.RemoteEndPoint).RemoveScopeID().ToString();
                OneSocket.WriteAll(Level.INFORMATION, "OneSocket - New Connection Received (",info.remoteEndPointStr, ")");
            }

            bool zipped;
            if (GetMessage(info, out zipped) == 0)
                throw new OneSocketException(OneSocketExceptionType.InvalidMessage);

            //BE CAREFUL!! info.messageBuffer is recycled...
            //Every object that we deserialize should copy what they needs to... DONT HOLD references to info.messageBuffer

            OneSocketInfo receivedObject = null;
            try
            {
                // Unwrap receives the whole recycled buffer from offset 0 and not messageSize, so
                // it depends on the wrapped data's own length information rather than on the
                // buffer's length.
                byte[] uncompressed = LZ4Codec.Unwrap(info.messageBuffer, 0);

                BinaryFormatter br = new BinaryFormatter();
                using (MemoryStream aux = new MemoryStream(uncompressed))
                    receivedObject = (OneSocketInfo)br.Deserialize(aux);
            }
            catch (System.Runtime.Serialization.SerializationException e)
            {
                // Only serialization errors are absorbed here: the message is dropped and the
                // connection stays open. Other exceptions propagate and terminate the connection.
                OneSocket.WriteAll(Level.ERROR, "OneSocket - HandleClientComm: receive invalid obj: ", e.ToString());
                return;
            }

            OneSocketSender.SetHealth(receivedObject.HealthEPSource, receivedObject.Health);

            // Taken from every message, but HandleClientCommAsync reads it only after the first
            // one.
            info.dedicatedThread = receivedObject.DedicatedThread; 

            if (receivedObject.IsPing || receivedObject.IsRequest)
            {
                // Registers the connection as a two-way channel once, on the first ping or request
                // that carries a ConnectionID; SendSyncResponse later connects by this ID.
                if (info.connectionID == null && receivedObject.ConnectionID != null)
                {
                    info.connectionID = receivedObject.ConnectionID;
                    OneSocketSender.AddTwoWayConnection(info.connectionID, new OneSocketServerSender(info.client));

                    OneSocket.WriteAll(Level.INFORMATION, "OneSocket - Two way connection (", info.remoteEndPointStr,") connectionID: ", (info.connectionID??"null"));
                }

                if(receivedObject.IsPing)
                {
                    //If it is just a ping message, no further execution is needed
                    if (receivedObject is OneSocketRemoteDebugCommand)
                        ExecuteDebugCommand(receivedObject as OneSocketRemoteDebugCommand);

                    return;
                }
            }


            // Request or response handling runs on another thread, so this reader can return to
            // the socket.
            FireAndForget(new ProcessReadObjectDelegate(ProcessReadObject), receivedObject, info);
        }

        /// <summary>
        /// The command is split on semicolons into a target, an action and an optional value. For
        /// example, workdispatcher;setmaxthread;16 calls UpdateMaxThreads(16). An unknown or empty
        /// target matches no case and is ignored.
        /// </summary>
        private void ExecuteDebugCommand(OneSocketRemoteDebugCommand oneSocketRemoteDebugCommand)
        {
            OneSocket.WriteAll(Level.VERBOSE, "New debug command!! ", oneSocketRemoteDebugCommand.Command);
          /*
           * A list for all arguments is on the right name;value separated by slash
           */

            string[] commandSplitted = oneSocketRemoteDebugCommand.Command.Split(new char[] { ';' });
            switch (commandSplitted[0])
            {
                case "workdispatcher":
                    ExecuteDebugWorkDispatcherCommand(commandSplitted);
                    break;
                case "onesocket":
                    ExecuteDebugWorkOneSocketCommand(commandSplitted);
                    break;
            }
            
        }

        /// <summary>
        /// Reports the number of dedicated reading threads, or suspends or resumes all of them.
        /// </summary>
        private void ExecuteDebugWorkOneSocketCommand(string[] commandSplitted)
        {

            try
            {
                // A command without a second part throws here, and the catch below logs it.
                string auxCommand = commandSplitted[1];

                switch (auxCommand)
                {
                    case "numberofdedicated":
                        OneSocket.WriteAll(Level.VERBOSE, "Command result: ", DedicatedThreads.Count.ToString());
                        break;
                    case "stopdedicated":
                        foreach (Thread th in DedicatedThreads)
                        {
                            OneSocket.WriteAll(Level.VERBOSE, "suspending ", th.ManagedThreadId.ToString());
                            // A suspended thread stops reading its connection until startdedicated
                            // resumes it.
                            th.Suspend();
                        }
                        OneSocket.WriteAll(Level.VERBOSE, "Command done!");
                        break;
                    case "startdedicated":
                        foreach (Thread th in DedicatedThreads)
                        {
                            OneSocket.WriteAll(Level.VERBOSE, "starting ", th.ManagedThreadId.ToString());
                            th.Resume();
                        }
                        OneSocket.WriteAll(Level.VERBOSE, "Command done!");
                        break;
                }
            }
            catch (Exception e)
            {
                OneSocket.WriteAll(Level.ERROR, "Command exception: ", e.ToString());
            }
        }

        /// <summary>
        /// Inspects the work dispatcher queue or changes its thread limits; the third part must
        /// parse as Int32, or the catch logs the error.
        /// </summary>
        private void ExecuteDebugWorkDispatcherCommand(string[] commandSplitted)
        {
            try
            {
                string auxCommand = commandSplitted[1];
                List<WorkDispatcherArgs> res;

                switch (auxCommand)
                {
                    case "getqueue":
                        lock (Dispatcher.queueMutex)
                        {
                            OneSocket.WriteAll(Level.VERBOSE, "Command result: ", Dispatcher.queue.Count.ToString());
                            // The queue is copied under queueMutex and logged after the lock is
                            // released, so the lock is held only for the copy.
                            res = new List<WorkDispatcherArgs>(Dispatcher.queue);
                        }

                        OneSocket.WriteAll(Level.VERBOSE, "-----------------------------");
                        foreach (var v in res)
                        {
                            OneSocket.WriteAll(Level.VERBOSE, (v.Method.Target == null ? "null" : v.Method.Target.GetType().ToString()), " ", v.Method.Method.Name);
                        }
                        OneSocket.WriteAll(Level.VERBOSE, "-----------------------------");
                        break;

                    case "setminthread":
                        Dispatcher.UpdateMinThreads(Int32.Parse(commandSplitted[2]));
                        OneSocket.WriteAll(Level.VERBOSE, "Command done!");
                        break;

                    case "setminidlethread":
                        Dispatcher.UpdateMinIdleThreads(Int32.Parse(commandSplitted[2]));
                        OneSocket.WriteAll(Level.VERBOSE, "Command done!");
                        break;

                    case "setmaxthread":
                        Dispatcher.UpdateMaxThreads(Int32.Parse(commandSplitted[2]));
                        OneSocket.WriteAll(Level.VERBOSE, "Command done!");
                        break;
                }


            }
            catch (Exception e)
            {
                OneSocket.WriteAll(Level.ERROR, "Command exception: ", e.ToString());
            }
        }

        delegate void ProcessReadObjectDelegate(OneSocketInfo receivedObject, ConnectionInfo info);
        /// <summary>
        /// Handles one decoded object. Requests are invoked by reflection on the handler and
        /// answered when sync; anything else is treated as a response and passed to
        /// OneSocketSender.SetResponse.
        /// </summary>
        private void ProcessReadObject(OneSocketInfo receivedObject, ConnectionInfo info)
        {
            bool storeRequest = false;
            // Sets the hosting context from the object's InstanceName before any handler runs.
            HostingHelper.SetInstanceContext(receivedObject.InstanceName);

            if (receivedObject.IsRequest)
            {
                var arriveTime = DateTime.Now;

                OneSocketRequestInfo request = (OneSocketRequestInfo)receivedObject;

                Object handler = null;
                Object result = null;                
                Exception resultException = null;

                try
                {
                    handler = GetHandlerToProcessRequest(request, info.remoteEndPointStr);


                    // Resolved from the request's type name. A name that does not resolve gives
                    // null, so the InvokeMember call below throws, and the general catch turns
                    // that into an exception response.
                    Type type = Type.GetType(request.Type);

                    // A request is queued only when nothing was found and no handler of any kind
                    // is registered. storeRequest then stops the finally block from answering,
                    // because the replay will answer later.
                    if ((handler == null) && !HasHandler())
                    {
                        OneSocket.WriteAll(Level.DEBUG, "Enqueue request. No handler. Request:", request.ToString());
                        RequestInfoQueue.Enqueue(new KeyValuePair<OneSocketRequestInfo, ConnectionInfo>(request, info));
                        storeRequest = true;
                        return;
                    }

                    try
                    {
                        // Public and non-public instance methods, including inherited ones, are
                        // matched by name and argument list.
                        result = type.InvokeMember(request.MethodName, BindingFlags.InvokeMethod | BindingFlags.FlattenHierarchy | BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, handler, request.Arguments);
                    }
                    catch (System.Reflection.TargetInvocationException tioEx)
                    {
                        // Reflection wraps exceptions thrown by the invoked method; the inner
                        // exception is the one sent back.
                        resultException = tioEx.InnerException;
                        OneSocket.WriteAll(Level.ERROR, "Ex: " + resultException);
                    }

                }
                catch (OneSocketException ex)
                {
                    resultException = ex;
                    Level traceLevel = Level.ERROR;
                    // A missing remote object is logged at verbose level rather than as an error.
                    if (ex.Type == OneSocketExceptionType.RemoteObjectNotFound)
                        traceLevel = Level.VERBOSE;
                    OneSocket.WriteAll(traceLevel, "OneSocket - OneSocketListener Exception: ", ex.Message);
                }
                catch (Exception ex)
                {
                    resultException = ex;
                    OneSocket.WriteAll(Level.ERROR, "OneSocket - OneSocketListener Exception",
                                        Environment.NewLine, " Type: ", request.Type ?? "null",
                                        Environment.NewLine, " Sync: ", request.Sync.ToString(),
                                        Environment.NewLine, " RemoteObjectID: ", request.RemoteObjectID ?? "null",
                                        Environment.NewLine, " ConnectionID: ", request.ConnectionID ?? "null",
                                        Environment.NewLine, " EntityTO: ", request.EntityTo.ToString(),
                                        Environment.NewLine, " MethodName: ", request.MethodName ?? "null",
                                        Environment.NewLine, " Handler: ", handler == null ? "null" : handler.ToString(),
                                        Environment.NewLine, " Arguments: ", request.Arguments.Length.ToString(),
                                        Environment.NewLine, " Exception: ", ex.ToString()
                                      );
                }
                finally
                {
                    // Every request that was not queued reaches SendSyncResponse, with either the
                    // result or the exception.
                    if (!storeRequest)
                        SendSyncResponse(request, info, result, resultException);
                }
            }
            else
            {
                OneSocketSender.SetResponse((OneSocketResponseInfo)receivedObject);
            }
        }

        /// <summary>
        /// Picks the invocation target. A request with a RemoteObjectID gets its registered remote
        /// object; otherwise it gets the well-known handler for EntityTo, or ConnectionHandler when
        /// no well-known map is registered. Lookup failures throw the OneSocket exceptions that
        /// ProcessReadObject handles.
        /// </summary>
        object GetHandlerToProcessRequest(OneSocketRequestInfo request, string remoteEndPoint)
        {
            // This if has no braces: the following if-else is its body, and the last else belongs
            // to this RemoteObjectID test.
            if(request.RemoteObjectID == null)
            if (WellKnownsHandler == null)
            {
                // This may be null when no connection handler is registered either, and
                // ProcessReadObject then queues the request.
                return ConnectionHandler;
            }
            else
            {
                object selected = null;
                if (!WellKnownsHandler.TryGetValue(request.EntityTo, out selected))
                {
                    throw new OneSocketEntityNotRunningInProcessException(request, remoteEndPoint);
                }
                else
                    return selected;
            }
            else
            {
                OneSocketRemoteObject roh = GetRemoteObject(request.RemoteObjectID);

                if(roh == null)
                    throw new OneSocketRemoteObjectNotFoundException(request);

                return roh;
            }
        }

        /// <summary>
        /// Answers only sync requests. Without a ConnectionID it connects to an endpoint: the
        /// socket's remote end for per-client instances, or the request's EndPoint for the
        /// singleton. With a ConnectionID it reuses the two-way connection registered by
        /// ReadAndProcess. Failures are logged, and the request gets no answer.
        /// </summary>
        public void SendSyncResponse(OneSocketRequestInfo request, ConnectionInfo info, object result, Exception resultException)
        {
            try
            {
                if (request.Sync)
                {
                    OneSocketServerSender serverSender;

                    // Create OneSocketServerSender for response
                    if (request.ConnectionID == null)
                    {
                        IPEndPoint endPoint;
                        if (this.sendResponseToRequestSocket)
                            endPoint = ((IPEndPoint)info.client.Client.RemoteEndPoint).RemoveScopeID();
                        else
                            endPoint = request.EndPoint.RemoveScopeID();

                        serverSender = (OneSocketServerSender)OneSocketSender.Connect(fromEntityType, endPoint);
                    }
                    else
                    {
                        serverSender = (OneSocketServerSender)OneSocketSender.Connect(request.ConnectionID);
                    }

                    // Both paths key the queued response by the request's RequestID.
                    if(resultException == null)
                        serverSender.EnqueueResponse(request.RequestID, result);
                    else
                        serverSender.EnqueueExceptionResponse(request.RequestID, resultException);
                }
            }
            catch (Exception e)
            {
                OneSocket.WriteAll(Level.ERROR, "OneSocket - OneSocketListener Exception",
                                    Environment.NewLine, " Type: ", request.Type??"null",
                                    Environment.NewLine, " Sync: ", request.Sync.ToString(),
                                    Environment.NewLine, " RemoteObjectID: ", request.RemoteObjectID??"null",
                                    Environment.NewLine, " ConnectionID: ", request.ConnectionID??"null",
                                    Environment.NewLine, " EntityTO: ", request.EntityTo.ToString(),
                                    Environment.NewLine, " MethodName: ", request.MethodName??"null",
                                    Environment.NewLine, " Arguments: ", request.Arguments.Length.ToString(),
                                    Environment.NewLine, " Exception: ", e.ToString()
                                  );
            }
        }
        #endregion

        #region Remote Objects
        /// <summary>
        /// An ObjectID may be registered only once; a duplicate throws, and the first registration
        /// stays.
        /// </summary>
        internal static void RegisterRemoteObject(OneSocketRemoteObject oneSocketRemoteObject)
        {
            lock (RemoteObjectHandlers)
            {
                if (RemoteObjectHandlers.ContainsKey(oneSocketRemoteObject.ObjectID))
                    throw new Exception("The remote object handler is already registered");

                RemoteObjectHandlers.Add(oneSocketRemoteObject.ObjectID, oneSocketRemoteObject);
            }
        }

        internal static void UnregisterRemoteObject(OneSocketRemoteObject oneSocketRemoteObject)
        {
            lock (RemoteObjectHandlers)
            {
                // Removing an unknown ID does nothing.
                RemoteObjectHandlers.Remove(oneSocketRemoteObject.ObjectID);
            }
        }

        /// <summary>
        /// Returns null when the ID is unknown; GetHandlerToProcessRequest turns that into a
        /// not-found exception.
        /// </summary>
        internal static OneSocketRemoteObject GetRemoteObject(string remoteObjectID)
        {
            OneSocketRemoteObject roh = null;

            lock (RemoteObjectHandlers)
            {
                RemoteObjectHandlers.TryGetValue(remoteObjectID, out roh);
            }

            return roh;
        }
        #endregion



        /// <summary>
        /// The endpoint for the IP version given by OneSocket.PreferredVersion.
        /// </summary>
        public static IPEndPoint EndPoint { get { return GetEndPoint(OneSocket.PreferredVersion); } }
        public static IPEndPoint GetEndPoint(IPVersion addressFamily)
        {
            // IPv4 returns the IPv4 endpoint. IPv6 and any other value fall through to the IPv6
            // endpoint, which is null if none was configured.
            switch (addressFamily)
            {
                case IPVersion.IPv4:
                    return IPv4EndPoint;
                case IPVersion.IPv6:
                default:
                    return IPv6EndPoint;
            }
        }

        /// <summary>
        /// Converts the socket address family with ToIPVersion and reuses the IPVersion overload.
        /// </summary>
        internal static IPEndPoint GetEndPoint(System.Net.Sockets.AddressFamily addressFamily)
        {
            return GetEndPoint(addressFamily.ToIPVersion());
        }

    }
}
