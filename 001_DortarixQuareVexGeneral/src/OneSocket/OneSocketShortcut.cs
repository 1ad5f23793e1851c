/*
 * Answers OneSocket calls inside the process instead of over a socket: each request is invoked by
 * reflection on the ShortCut object, with the type looked up by name through Type.GetType.
 * Asynchronous calls capture the hosting instance context on the caller's thread, run the
 * invocation through the FireAndForget delegate given at construction, and report the outcome to
 * an optional callback. Synchronous calls invoke directly on the caller's thread. Connection
 * members do nothing, timeouts and routing flags do not change the call, and the optional Group
 * takes part only in Terminate and AsyncBroadcastRequest.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Reflection;
using Dortarix.Tools;
using Dortarix.Tools.Trace;

namespace Dortarix.QuareVex.General.OneSocket
{
    public class OneSocketShortcut : AbsOneSocketServerGroupSender
    {
        public OneSocketShortcut(object shortcut, OneSocket.FireAndForgetDelegate fireAndForget)
        {
            this.ShortCut = shortcut;
            this.FireAndForget = fireAndForget;
        }

        public OneSocketShortcut(object shortcut, OneSocket.FireAndForgetDelegate fireAndForget, AbsOneSocketServerGroupSender group) : this(shortcut, fireAndForget)
        {
            this.Group = group;
        }

        private object ShortCut { get; set; }
        private OneSocket.FireAndForgetDelegate FireAndForget { get; set; }
        private AbsOneSocketServerGroupSender Group { get; set; }

        /// <summary>
        /// Every endpoint maps to this object, so callers reach the local target whatever endpoint
        /// they pass.
        /// </summary>
        public override IOneSocketServerSender GetSender(IPEndPoint endPoint)
        {
            return this;
        }

        /// <summary>
        /// Returns false, meaning nothing is taken over, so a recovering sender that calls this
        /// keeps its queued messages.
        /// </summary>
        public override bool Distribute(List<OneSocketInfo> distribute)
        {
            return false;
        }

        public override void AddConnection(IPEndPoint iPEndPoint)
        {
            return;
        }

        public override void RemoveConnection(IPEndPoint iPEndPoint)
        {
            return;
        }

        /// <summary>
        /// Terminates the wrapped group once and drops it, so a second Terminate does nothing.
        /// </summary>
        public override void Terminate()
        {
            if (Group != null)
            {
                Group.Terminate();
                Group = null;
            }
        }

        public override void Ping()
        {
            return;
        }

        /// <summary>
        /// Reports a null endpoint because the call never leaves the process.
        /// </summary>
        public override void AsyncRequest(ref IPEndPoint endPoint, string type, string methodName, params object[] parameters)
        {
            endPoint = null;
            AsyncRequest(type, methodName, parameters);
        }

        /// <summary>
        /// Drops both syncTimeout and canSendToOther, and sends without a callback.
        /// </summary>
        public override void AsyncRequest(int syncTimeout, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            AsyncRequest((AsyncCallback)null, null, type, methodName, parameters);
        }


        /// <summary>
        /// The instance context is read here, on the caller's thread, and passed along so
        /// AsyncRequestInvokeMember can set it on whichever thread runs the invocation.
        /// </summary>
        public override void AsyncRequest(AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            string instance = HostingHelper.GetInstanceFromContext();
            this.FireAndForget(
                new Action<string, string, string, object[], AsyncCallback, object>(AsyncRequestInvokeMember),
                new object[] { instance, type, methodName, parameters, callback, state });
        }


        /// <summary>
        /// Invokes methodName on ShortCut with instance, public and non-public binding. The
        /// callback gets a OneSocketAsyncResult whose error is null on success, the inner exception
        /// when the target method threw, or the caught exception otherwise. For example, an unknown
        /// type name makes Type.GetType return null and the call fail with NullReferenceException.
        /// Without a callback, failures are only logged.
        /// </summary>
        private void AsyncRequestInvokeMember(string instance, string type, string methodName, object[] parameters, AsyncCallback callback, object state)
        {
            try
            {
                DateTime begin = DateTime.Now;
                HostingHelper.SetInstanceContext(instance);
                Type.GetType(type).InvokeMember(methodName,
                    BindingFlags.Instance |
                    BindingFlags.Public |
                    BindingFlags.NonPublic |
                    BindingFlags.InvokeMethod,
                    null,
                    this.ShortCut,
                    parameters);
                if (callback != null)
                {
                    callback(new OneSocketAsyncResult(state, false, null));
                }
            }
            catch (TargetInvocationException targetException)
            {
                OneSocket.WriteAll(Level.WARN, "OneSocket - invoke ", methodName, " in ", type, " Exception: ", targetException.ToString());
                if (callback != null)
                {
                    callback(new OneSocketAsyncResult(state, false, targetException.InnerException));
                }
            }
            catch ( Exception ex )
            {
                OneSocket.WriteAll(Level.WARN, "OneSocket - invoke ", methodName, " in ", type, " Exception: ", ex.ToString());
                if (callback != null)
                {
                    callback(new OneSocketAsyncResult(state, false, ex));
                }
            }
        }

        public override void AsyncRequest(int syncTimeout, AsyncCallback callback, object state, string type, string methodName, params object[] parameters)
        {
            AsyncRequest(callback, state, type, methodName, parameters);
        }


        public override void AsyncRequest(bool canSendToOther, int syncTimeout, AsyncCallback callback, object state, string type, string methodName,
            params object[] parameters)
        {
            AsyncRequest(callback, state, type, methodName, parameters);
        }

        public override void AsyncBroadcastRequest(AsyncCallback callback, object state, string type, string methodName,
            params object[] parameters)
        {
            // Runs the call locally first, then broadcasts it through the group if one is
            // attached, with the same callback, so the callback can run more than once.
            AsyncRequest(callback, state, type, methodName, parameters);
            if (this.Group != null)
            {
                this.Group.AsyncBroadcastRequest(callback, state, type, methodName, parameters);
            }
        }

        public override object SyncRequest(ref IPEndPoint endPoint, string type, string methodName, params object[] parameters)
        {
            endPoint = null;
            return this.SyncRequest(type, methodName, parameters);
        }

        /// <summary>
        /// Drops the timeout and forwards the other arguments unchanged.
        /// </summary>
        public override object SyncRequest(int timeout, string remoteObjectID, string type, string methodName, params object[] parameters)
        {
            return this.SyncRequest(remoteObjectID, type, methodName, parameters);
        }


        public override object SyncRequest(bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            return SyncRequest(false, canSendToOther, type, methodName, parameters);
        }


        /// <summary>
        /// Invokes synchronously on the caller's thread; discardable and canSendToOther do not
        /// change the call. An exception thrown by the target method is unwrapped from
        /// TargetInvocationException and rethrown. Any other failure, such as an unknown type or
        /// member, is logged and yields null, so null can mean either a null result or a failed
        /// lookup.
        /// </summary>
        public override object SyncRequest(bool discardable, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            DateTime begin = DateTime.Now;
            try
            {
                return Type.GetType(type).InvokeMember(methodName,
                    BindingFlags.Instance |
                    BindingFlags.Public |
                    BindingFlags.NonPublic |
                    BindingFlags.InvokeMethod,
                    null,
                    this.ShortCut,
                    parameters);
            }
            catch (TargetInvocationException targetException)
            {
                throw targetException.InnerException;
            }
            catch ( Exception e )
            {
                OneSocket.WriteAll(Level.WARN, "OneSocket - ", e.ToString());
            }
            return null;
        }

        /// <summary>
        /// The same invocation as above; timeout and canSendToOther have no effect because the call
        /// completes on the caller's thread.
        /// </summary>
        public override object SyncRequest(int timeout, bool canSendToOther, string type, string methodName, params object[] parameters)
        {
            try
            {
                return Type.GetType(type).InvokeMember(methodName,
                    BindingFlags.Instance |
                    BindingFlags.Public |
                    BindingFlags.NonPublic |
                    BindingFlags.InvokeMethod,
                    null,
                    this.ShortCut,
                    parameters);
            }
            catch (TargetInvocationException targetException)
            {
                throw targetException.InnerException;
            }
            catch ( Exception e )
            {
                OneSocket.WriteAll(Level.WARN, "OneSocket - ", e.ToString());
            }
            return null;
        }

        private delegate void InvokeDelegate();
    }
}
