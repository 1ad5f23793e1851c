/*
 * Base for a sender that serves a group of OneSocket servers. Its concrete overloads only fill in
 * defaults and forward to the abstract ones. A missing timeout becomes OneSocket.DefaultTimeout,
 * and a missing canSendToOther flag becomes true. Each concrete overload that takes remoteObjectID
 * drops it, so those requests carry no object target. The abstract members do the actual sending,
 * connection handling and distribution. OneSocketAsyncResult is an already-completed result
 * carrying the caller's state, a timeout flag and any error.
 */
using System;
using System.Net;
using System.Net.Sockets;

using Dortarix.Tools;

using System.Threading;
using System.Collections.Generic;
using Dortarix.Tools.ExtensionMethods;

namespace Dortarix.QuareVex.General.OneSocket
{
    public abstract class AbsOneSocketServerGroupSender : IOneSocketServerSender
    {
       
        public void AsyncRequest(int syncTimeout, string type, string methodName, params object[] parameters)
        {
            // Resolves to the abstract (syncTimeout, canSendToOther, type, methodName) overload.
            AsyncRequest(syncTimeout, true, type, methodName, parameters);
        }
        public void AsyncRequest(string type, string methodName, params object[] parameters)
        {
            AsyncRequest(OneSocket.DefaultTimeout, true, type, methodName, parameters);
        }
        public void AsyncRequest(string remoteObjectID, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            // Passes through the overload below, which drops remoteObjectID, and reaches the
            // abstract callback overload with the default timeout.
            AsyncRequest(OneSocket.DefaultTimeout, remoteObjectID, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(int syncTimeout, string remoteObjectID, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            // remoteObjectID is dropped, and the call reaches the abstract (syncTimeout, callback,
            // state, ...) overload.
            AsyncRequest(syncTimeout, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(bool canSendToOthers, int syncTimeout, string remoteObjectID, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            // Keeps the caller's canSendToOthers and timeout but drops remoteObjectID, reaching
            // the abstract overload that takes the flag first.
            AsyncRequest(canSendToOthers, syncTimeout, callback, state, type, methodName, parameters);
        }

        public void AsyncRequest(int syncTimeout, string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            // Drops remoteObjectID and passes through the (syncTimeout, type, ...) overload, which
            // adds canSendToOther = true.
            AsyncRequest(syncTimeout, type, methodName, parameters);
        }

        public void AsyncRequest(string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            AsyncRequest(OneSocket.DefaultTimeout, remoteObjectID, type, methodName, parameters);
        }

        public object SyncRequest(string type, string methodName, params object[] parameters)
        {
            // Resolves to the abstract (canSendToOther, type, methodName) overload with the flag
            // set to true.
            return SyncRequest(true, type, methodName, parameters);
        }

        public object SyncRequest(string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            // Drops remoteObjectID and passes no timeout. The abstract SyncRequest(timeout,
            // remoteObjectID, ...) overload is the one that keeps the object ID.
            return SyncRequest(type, methodName, parameters);
        }
        #region IOneSocketServerSender Members

        public abstract IOneSocketServerSender GetSender(IPEndPoint endPoint);

        public void SetHealth(byte health)
        {
           // ignored on Server
        }


        public abstract void RemoveConnection(IPEndPoint iPEndPoint);

        public abstract void AsyncRequest(ref IPEndPoint endPoint, string type, string methodName, params object[] parameters);

        public abstract void AsyncRequest(int syncTimeout, bool canSendToOther, string type, string methodName, params object[] parameters);

        public abstract void AsyncRequest(int syncTimeout, AsyncCallback callback, object state, string type, string methodName, params object[] parameters);

        public abstract void AsyncRequest(bool canSendToOther, int asyncTimeout, AsyncCallback callback, object state, string type, string methodName, params object[] parameters);

        public abstract void AsyncRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters);

        public abstract void AsyncBroadcastRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters);

        public abstract object SyncRequest(ref IPEndPoint endPoint, string type, string methodName, params object[] parameters);

        public abstract object SyncRequest(bool canSendToOther, string type, string methodName,params object[] parameters);
        public abstract object SyncRequest(bool discardable, bool canSendToOther, string type, string methodName, params object[] parameters);

        public abstract object SyncRequest(int timeout, bool canSendToOther, string type, string methodName, params object[] parameters);

        public abstract object SyncRequest(int timeout, string remoteObjectID, string type, string methodName, params object[] parameters);
        
        #endregion

        #region IDistributable
        public abstract bool Distribute(List<OneSocketInfo> distribute);
        public abstract void AddConnection(IPEndPoint iPEndPoint);
        public abstract void Ping();
        public abstract void Terminate();
        /// <summary>
        /// Does nothing here, so endpoint updates take effect only in a subclass that overrides it.
        /// </summary>
        public virtual void UpdateEndPoints(IPEndPoint[] endPoints, bool twoWaySocket) { }
        #endregion
    }

    /// <summary>
    /// Reports itself completed and not synchronous, and reading its wait handle throws
    /// NotSupportedException. Callers must read it in the callback rather than wait on it.
    /// </summary>
    public class OneSocketAsyncResult : IAsyncResult
    {
        public OneSocketAsyncResult(object asyncState, bool timesOut, Exception e)
        {
            AsyncState = asyncState;
            ResultTimesOut = timesOut;
            Exception = e;
        }

        public bool ResultTimesOut { get; private set; }

        public Exception Exception { get; private set; }

        public object AsyncState { get; private set; }

        public System.Threading.WaitHandle AsyncWaitHandle
        {
            get { throw new System.NotSupportedException(); }
        }

        public bool CompletedSynchronously
        {
            get { return false; }
        }

        public bool IsCompleted
        {
            get { return true; }
        }
    }
}
