/*
 * Describes one callback target in one of two forms. The well-known form holds a component ID, a
 * URL, and per-call canSendToOther and timeout values. The local form is built from a delegate on
 * a OneSocketRemoteObject and records that object's ID, this process's connection identifier and
 * its listener endpoint. GetSender opens a connection matching the form. The Invoke methods build
 * the argument array with GetParameters and send the method name and the interface's type name.
 * The Begin methods return null, and the static End methods turn an async result into either the
 * remote exception or a TimeoutException.
 */
using System;

using Dortarix.QuareVex.General.OneSocket;
using Dortarix.Tools;
using Dortarix.Tools.ExtensionMethods;
using System.Net;
using System.Net.Sockets;

namespace Dortarix.QuareVex.General.Remoting
{
    [Serializable]
    public class RemoteInvocation
    {
        #region Fields
        // Homemade Remote Object
        protected readonly string remoteObjectID;
        /// <summary>
        /// Set only by the local constructor. It is null for well-known stones.
        /// </summary>
        private readonly string connectionID;

        // false -> homemade
        private readonly bool iswellknown;

        protected readonly string interfaceType;

        private readonly int paramCount;
        /// <summary>
        /// Set only by the local constructor, from this process's listener.
        /// </summary>
        private readonly IPEndPoint endPoint;
        #endregion

        public RemoteInvocation(string url, string methodName, int componentID, Type interfaceType, int paramCount)
            : this(url, methodName, componentID, interfaceType, paramCount, true, 30000)
        {

        }
        // Wellknown
        private readonly int componentID = -1;
        /// <summary>
        /// The local constructor sets none of url, canSendToOther or timeout, so local stones keep
        /// these defaults: an empty URL, canSendToOther true and 30000 ms.
        /// </summary>
        private readonly string url = string.Empty;
        protected readonly string methodName = string.Empty;
        private readonly bool canSendToOther = true;
        private readonly int timeout = 30000;
        public RemoteInvocation(string url, string methodName, int componentID, Type interfaceType, int paramCount, bool canSendToOther, int timeout)
        {
            this.componentID = componentID;
            this.url = url;
            this.methodName = methodName;

            // The interface is stored as its assembly-qualified name string, and that string is
            // what gets sent as the request type.
            this.interfaceType = interfaceType.AssemblyQualifiedName;
            this.iswellknown = true;
            this.paramCount = paramCount;
            this.canSendToOther = canSendToOther;
            this.timeout = timeout;
        }


        // Homemade
        public RemoteInvocation(Delegate d, int paramCount)
        {
            componentID = -1;
            // Captured when the stone is built, so later calls route back to this process's
            // connection.
            connectionID = OneSocket.OneSocket.ConnectionIdentifier;

            methodName = d.Method.Name;
            interfaceType = d.Target.GetType().AssemblyQualifiedName;
            iswellknown = false;
            this.paramCount = paramCount;

            // Throws InvalidCastException unless the target is a OneSocketRemoteObject.
            remoteObjectID = ((OneSocketRemoteObject)d.Target).ObjectID;

            endPoint = OneSocketListener.EndPoint;
        }

        #region public properties

        public bool IsWellknown
        {
            get
            {
                return iswellknown;
            }
        }
        public string URL
        {
            get
            {
                return url;
            }
        }
        public string ObjectURI
        {
            get
            {
                if (iswellknown)
                {
                    return url;
                }
                else
                {
                    return connectionID;
                }
            }
        }
        #endregion
        #region protected methods

        protected IOneSocketServerSender GetSender()
        {
            if (iswellknown)
            {
                // A sender is obtained on every invocation. Well-known stones connect by component
                // and URL, and local stones by connection ID and endpoint.
                return OneSocketSender.Connect(componentID, url);
            }
            return OneSocketSender.Connect(connectionID, componentID, endPoint);
        }

        protected object[] GetParameters(object source, object state, object result, object rhnd)
        {
            object[] parameters = null;

            // For a handler with parameters (source, state, result), paramCount is 3 and the array
            // is {source, state, result}. A count of 4 adds the handler, and every other count
            // falls to {source, result}.
            switch (paramCount)
            {
                case 3:
                    parameters = new object[] { source, state, result };
                    break;
                case 4:
                    parameters = new object[] { source, state, result, rhnd };
                    break;
                default:
                    parameters = new object[] { source, result };
                    break;
            }

            return parameters;
        }

        protected virtual void InvokeAsync(AsyncCallback callback, object callbackState, object source, object state, object result, object rhnd)
        {
            // remoteObjectID is null for well-known stones.
            GetSender().AsyncRequest(canSendToOther, timeout, remoteObjectID, callback, callbackState, interfaceType, methodName, GetParameters(source, state, result, rhnd));
        }
        protected virtual void InvokeAsync(AsyncCallback callback, object callbackState, object source, object state, object result, object rhnd, int timeoutParam)
        {
            GetSender().AsyncRequest(canSendToOther, timeoutParam, remoteObjectID, callback, callbackState, interfaceType, methodName, GetParameters(source, state, result, rhnd));
        }


        void InvokeSync(object source, object state, object result, object rhnd)
        {
            // The returned value is discarded. Exceptions from the request propagate.
            GetSender().SyncRequest(timeout, remoteObjectID, interfaceType, methodName, GetParameters(source, state, result, rhnd));
        }

        void InvokeSync(object source, object state, object result, object rhnd, int timeoutParam)
        {
            GetSender().SyncRequest(timeoutParam, remoteObjectID, interfaceType, methodName, GetParameters(source, state, result, rhnd));
        }

        public void CallBackEvent(object source, NotifierServiceEventArgs evt)
        {
            // Sends the event in the result slot, with null state and no handler.
            InvokeSync(source, null, evt, null);
        }

        public IAsyncResult BeginCallBackEvent(object source, NotifierServiceEventArgs evt, RemoteCallBackHandler rhnd, AsyncCallback callback, object state)
        {
            // state is used both as the callback state and as the state argument sent to the
            // remote side.
            InvokeAsync(callback, state, source, state, evt, rhnd);
            return null;
        }

        public static void EndCallBackEvent(IAsyncResult ar)
        {
            if (ar != null)
            {
                // Only a OneSocketAsyncResult is accepted, and any other type makes the cast
                // throw. A stored exception takes precedence over a timeout.
                var asyncResult = (OneSocketAsyncResult)ar;
                if (asyncResult.Exception != null)
                {
                    throw asyncResult.Exception;
                }
                if (asyncResult.ResultTimesOut)
                {
                    throw new TimeoutException();
                }
            }
        }
        #endregion

        #region TASKS INVOCATION  LOCALLY GENERATED

        public IAsyncResult BeginCallBack(object source, object state, ICallBackResult result, RemoteCallBackHandler rhnd, AsyncCallback callback, object callbackState, int timeout = 30000)
        {
            // The timeout passed here replaces the stored timeout for this call only.
            InvokeAsync(callback, callbackState, source, state, result, rhnd, timeout);
            return null;
        }

        public static void EndCallBack(IAsyncResult ar)
        {
            if (ar != null)
            {
                var asyncResult = (OneSocketAsyncResult)ar;
                if (asyncResult.Exception != null)
                {
                    throw asyncResult.Exception;
                }
                if (asyncResult.ResultTimesOut)
                {
                    throw new TimeoutException();
                }
            }
        }
        #endregion

        public void CallBack(object source, object state, ICallBackResult result, RemoteCallBackHandler rhnd)
        {
            CallBack(source, state, result, rhnd, 30000);
        }
        public void CallBack(object source, object state, ICallBackResult result, RemoteCallBackHandler rhnd, int timeout)
        {
            InvokeSync(source, state, result, rhnd, timeout);
        }

        public void Dispose()
        {
            if (remoteObjectID != null)
            {
                // Only local stones have a remoteObjectID. If no object is registered under that
                // ID, nothing is disposed.
                OneSocketRemoteObject o = OneSocketListener.GetRemoteObject(remoteObjectID);
                if (o != null)
                {
                    o.Dispose();
                }
            }
        }

        public override string ToString()
        {
            var sb = new System.Text.StringBuilder();

            // The remote object ID and the connection ID are not included in this text.
            sb.Append(" ComponentID:").Append(componentID);
            sb.Append(" IsWellknow:").Append(iswellknown);
            sb.Append(" URL:").Append(url);
            sb.Append(" methodName:").Append(methodName);
            sb.Append(" type").Append(interfaceType);
            sb.Append(" parameterCount").Append(paramCount);

            return sb.ToString();
        }
    }
}
